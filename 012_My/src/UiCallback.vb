''' <summary>A callback without arguments that the restore worker runs on the form's thread.</summary>
Public Delegate Sub UiCallback()
