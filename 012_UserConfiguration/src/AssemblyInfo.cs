[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("UserConfiguration.Tests")]
