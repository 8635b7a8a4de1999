// Row highlight of the search grid, and the popups of the field and value editors.
function trh(row, out) {
  row.style.backgroundColor = out ? '' : '#dde8ff';
}
// Called from the onClick of links to "#": the link is not followed, so that the page's address
// keeps no "#" and the editors' script that sets the opener's address to itself reloads it.
function openWin(url, width, height, features) {
  if (window.event) window.event.preventDefault();
  window.open(url, '_blank', 'width=' + width + ',height=' + height + ',resizable=yes,scrollbars=yes' + (features ? ',' + features : ''));
}
