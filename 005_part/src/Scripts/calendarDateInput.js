// The date field of validate.aspx: DateInput(name, required, format) writes a text input named
// name for a date in the given format.
function DateInput(name, required, format) {
  document.write('<input type="text" name="' + name + '" id="' + name + '" placeholder="' + format + '"' + (required ? ' required' : '') + ' />');
}
