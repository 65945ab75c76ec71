<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Armory.Tests")>
