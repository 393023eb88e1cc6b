Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("Valvatec.SmartanalysisD.UploadClient")>
<Assembly: AssemblyDescription("")>
<Assembly: AssemblyCompany("Valvatec")>
<Assembly: AssemblyProduct("Valvatec.SmartanalysisD.UploadClient")>
<Assembly: AssemblyCopyright("Copyright © Valvatec")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion(Global.Controllers.VersionInfo.ReleaseVersion)>
<Assembly: AssemblyFileVersion(Global.Controllers.VersionInfo.ReleaseVersion)>
<Assembly: InternalsVisibleTo("UploadClient.Tests")>
