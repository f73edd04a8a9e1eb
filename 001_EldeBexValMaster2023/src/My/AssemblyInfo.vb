<Assembly: Global.System.Reflection.AssemblyTitle("代価管理2023")>
<Assembly: Global.System.Reflection.AssemblyProduct("代価管理2023")>
<Assembly: Global.System.Reflection.AssemblyVersion("1.0.0.0")>
<Assembly: Global.System.Reflection.AssemblyFileVersion("1.0.0.0")>
<Assembly: Global.System.Runtime.CompilerServices.InternalsVisibleTo("001_EldeBexValMaster2023.Tests")>
