''' <summary>
''' A piece of work a worker thread hands to the UI thread through Control.Invoke.
''' </summary>
Friend Delegate Sub UiCallback()
