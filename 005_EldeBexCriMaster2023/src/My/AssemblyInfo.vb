' アセンブリ情報（DialogVersion が GetMyFileVersion で表示するファイル バージョン）
<Assembly: AssemblyTitle("単価管理2023")>
<Assembly: AssemblyProduct("EldeBexCriMaster2023")>
<Assembly: AssemblyVersion("2023.1.0.0")>
<Assembly: AssemblyFileVersion("2023.1.0.0")>
<Assembly: Global.System.Runtime.CompilerServices.InternalsVisibleTo("005_EldeBexCriMaster2023.Tests")>
