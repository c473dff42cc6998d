// Client functions of the pages
// Sort by a column heading: go to its sort URL
function ew_Sort(e, url, type) {
	window.location = url;
}
