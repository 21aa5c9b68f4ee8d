[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Chart.Tests")]
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("OrderEntry.Tests")]
