Imports System.Reflection
Imports System.Resources
Imports System.Runtime.InteropServices

' General Information about an assembly is controlled through the following 
' set of attributes. Change these attribute values to modify the information
' associated with an assembly.

' Review the values of the assembly attributes

<Assembly: AssemblyTitle("VCOMConfig")>
<Assembly: AssemblyDescription("")>
<Assembly: AssemblyCompany("QuateVel")>
<Assembly: AssemblyProduct("vcom.example")>
<Assembly: AssemblyCopyright("Copyright © 2008")>
<Assembly: AssemblyTrademark("")>

' Version information for an assembly consists of the following four values:
'
'      Major Version
'      Minor Version 
'      Build Number
'      Revision
<Assembly: AssemblyVersion("2.0.0.0")>

<Assembly:  ComVisible(False)>
<Assembly:  Guid("acfd8fa5-d9e1-425a-8170-4b775294ad39")>
