' The tests reach the studio's Friend My.MyApplication (its provider) and its Friend controls. The
' project's InternalsVisibleTo item writes nothing here, as the build generates no assembly info.
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("GartaNia.Tests")>
