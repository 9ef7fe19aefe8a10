' The tests drive the monitor's own window and module (tests/CollectorsMonitor.Tests).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("CollectorsMonitor.Tests")>
