' The host stand-in program: registers the add-in's classes in the component categories, as
' registering DORDEZO.dll for COM does; finds them again through the categories and by ProgID.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs

''' <summary>
''' The add-in assembly as the host sees it after registration: every class's
''' ComRegisterFunction has run, so the categories (MxCommands, MxCommandBars, GxCommands,
''' GxCommandBars, EditorExtensions) hold their registry keys.
''' </summary>
Public Class AddInRegistry
    Private ReadOnly m_assembly As Assembly

    ''' <summary>Loads DORDEZO.dll from beside this program and registers its classes.</summary>
    Public Shared Function LoadAddIn() As AddInRegistry
        Dim sPath As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DORDEZO.dll")
        Return New AddInRegistry(Assembly.LoadFrom(sPath))
    End Function

    ''' <summary>Registers every public class of the assembly that has a ComRegisterFunction.</summary>
    Public Sub New(ByVal addIn As Assembly)
        m_assembly = addIn
        For Each t As Type In addIn.GetExportedTypes()
            If Not t.IsClass OrElse t.IsAbstract Then Continue For
            Register(t)
        Next
    End Sub

    ''' <summary>The registry key COM registration hands a String-taking register function.</summary>
    Public Shared Function RegKeyOf(ByVal t As Type) As String
        Return String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", t.GUID)
    End Function

    ''' <summary>Unregisters every class again (each ComUnregisterFunction), as unregistering the
    ''' DLL does: the add-in's classes leave the categories.</summary>
    Public Sub Unregister()
        For Each t As Type In m_assembly.GetExportedTypes()
            If t.IsClass AndAlso Not t.IsAbstract Then Invoke(t, GetType(ComUnregisterFunctionAttribute))
        Next
    End Sub

    Private Shared Sub Register(ByVal t As Type)
        Invoke(t, GetType(ComRegisterFunctionAttribute))
    End Sub

    ''' <summary>Calls the class's shared methods marked with the attribute (declared on the class
    ''' itself) with the class's Type or its registry key, whichever the method takes.</summary>
    Private Shared Sub Invoke(ByVal t As Type, ByVal attribute As Type)
        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.DeclaredOnly
        For Each m As MethodInfo In t.GetMethods(flags)
            If m.GetCustomAttributes(attribute, False).Length = 0 Then Continue For
            Dim ps() As ParameterInfo = m.GetParameters()
            If ps.Length <> 1 Then Continue For
            If ps(0).ParameterType Is GetType(String) Then
                m.Invoke(Nothing, New Object() {RegKeyOf(t)})
            Else
                m.Invoke(Nothing, New Object() {t})
            End If
        Next
    End Sub

    ''' <summary>The classes registered in a category ("MxCommands", "MxCommandBars", "GxCommands",
    ''' "GxCommandBars", "EditorExtensions"), in registration order.</summary>
    Public Function TypesIn(ByVal category As String) As List(Of Type)
        Return ComponentCategories.RegisteredTypes(category)
    End Function

    ''' <summary>The class with a ProgID ("DORDEZO.clsToolbarHEM") or CLSID ("{...}"); Nothing if none.</summary>
    Public Function TypeOfID(ByVal id As String) As Type
        If String.IsNullOrEmpty(id) Then Return Nothing
        Return ESRI.ArcGIS.Framework.HostClasses.Resolve(id)
    End Function
End Class
