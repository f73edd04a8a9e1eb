<Assembly: AssemblyTitle("表紙管理2023")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
<Assembly: Global.System.Runtime.CompilerServices.InternalsVisibleTo("004_EldeBexEditCover2023.Tests")>
