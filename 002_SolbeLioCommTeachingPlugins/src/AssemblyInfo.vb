' The tests reach the plugins' Friend members: commands, panels, the sets and settings of a plugin.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SolbeLioCommTeaching.Tests")>
