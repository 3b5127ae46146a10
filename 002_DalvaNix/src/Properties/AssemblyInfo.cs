using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("DalvaNix.Tests")]
