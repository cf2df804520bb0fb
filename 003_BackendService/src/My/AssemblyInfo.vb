Imports System.Reflection

<Assembly: AssemblyTitle("siBackend")>
<Assembly: AssemblyProduct("siBackend")>
<Assembly: AssemblyVersion("2.0.0.0")>
<Assembly: AssemblyFileVersion("2.0.0.0")>
