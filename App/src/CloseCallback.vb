''' <summary>A callback with no arguments (the main window's deactivate cache, the help window's close).</summary>
Public Delegate Sub CloseCallback()
