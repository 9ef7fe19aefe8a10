using System.Reflection;

[assembly: AssemblyTitle("TsCompare")]
[assembly: AssemblyCompany("QuataRo")]
[assembly: AssemblyProduct("TsCompare")]
[assembly: AssemblyVersion("1.0.0.0")]
[assembly: AssemblyFileVersion("1.0.0.0")]
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Compare.Tests")]
