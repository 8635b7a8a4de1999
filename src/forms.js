// Row highlight of the search grid, and the popups of the field and value editors.
function trh(row, out) {
  row.style.backgroundColor = out ? '' : '#dde8ff';
}
function openWin(url, width, height, features) {
  window.open(url, '_blank', 'width=' + width + ',height=' + height + ',resizable=yes,scrollbars=yes' + (features ? ',' + features : ''));
}
