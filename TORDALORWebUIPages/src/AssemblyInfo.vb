Imports System.Reflection

' General Information about an assembly is controlled through the following 
' set of attributes. Change these attribute values to modify the information
' associated with an assembly.

' Review the values of the assembly attributes

<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCopyright("Copyright IBM 2011")> 
<Assembly: AssemblyTrademark("")> 
<Assembly: AssemblyConfiguration("")> 
<Assembly: AssemblyCulture("")> 
<Assembly: CLSCompliant(True)> 

<Assembly: AssemblyVersionAttribute("1.1.2.0")> 
