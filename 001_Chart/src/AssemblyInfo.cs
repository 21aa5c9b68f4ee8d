[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Chart.Tests")]
