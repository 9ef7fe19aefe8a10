' Numbers log message levels from Status at zero through Debug at six.
Namespace IPCollector
Public Enum LogLevels
   Status = 0
   CriticalError = 1
   [Error] = 2
   Warning = 3
   Info = 4
   Advice = 5
   Debug = 6
End Enum
End Namespace
