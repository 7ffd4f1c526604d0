// The date field of validate.aspx: DateInput(name, required, format) writes a text input named
// name for a date in the given format. Whether it is required the page's own validators decide.
function DateInput(name, required, format) {
  document.write('<input type="text" name="' + name + '" id="' + name + '" placeholder="' + format + '" />');
}
