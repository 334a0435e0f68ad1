' The tests reach the room view's menu commands and dialogs, which are Friend.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SolbeLioCommTeaching.Tests")>
