// Lets the collector tests reach the internal decoders.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Collector.Tests")]
