' The host stand-in program: registers the add-in's classes in the component categories, as
' registering DORDEZO.dll for COM does, and finds them again by registry key or ProgID.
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
    Private ReadOnly m_byGuid As New Dictionary(Of Guid, Type)
    Private ReadOnly m_byProgID As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)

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
            m_byGuid(t.GUID) = t
            m_byProgID(ProgIDOf(t)) = t
            Register(t)
        Next
    End Sub

    Public ReadOnly Property AddIn() As Assembly
        Get
            Return m_assembly
        End Get
    End Property

    ''' <summary>The ProgID COM registration gives a class: its ProgId attribute, else its full name.</summary>
    Public Shared Function ProgIDOf(ByVal t As Type) As String
        Dim attrs() As Object = t.GetCustomAttributes(GetType(ProgIdAttribute), False)
        If attrs.Length > 0 Then Return CType(attrs(0), ProgIdAttribute).Value
        Return t.FullName
    End Function

    ''' <summary>The registry key COM registration hands a String-taking register function.</summary>
    Public Shared Function RegKeyOf(ByVal t As Type) As String
        Return String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", t.GUID)
    End Function

    ''' <summary>Calls the class's shared ComRegisterFunction methods (declared on the class itself)
    ''' with the class's Type or its registry key, whichever the method takes.</summary>
    Private Shared Sub Register(ByVal t As Type)
        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.DeclaredOnly
        For Each m As MethodInfo In t.GetMethods(flags)
            If m.GetCustomAttributes(GetType(ComRegisterFunctionAttribute), False).Length = 0 Then Continue For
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
        Dim result As New List(Of Type)
        For Each sKey As String In ComponentCategories.Registered(category)
            Dim t As Type = TypeOfKey(sKey)
            If t IsNot Nothing AndAlso Not result.Contains(t) Then result.Add(t)
        Next
        Return result
    End Function

    ''' <summary>The class a registry key "...\CLSID\{guid}" names; Nothing when it is not the add-in's.</summary>
    Public Function TypeOfKey(ByVal regKey As String) As Type
        Dim i As Integer = regKey.LastIndexOf("{"c)
        Dim j As Integer = regKey.LastIndexOf("}"c)
        If i < 0 OrElse j <= i Then Return Nothing
        Dim g As Guid
        Try
            g = New Guid(regKey.Substring(i + 1, j - i - 1))
        Catch ex As FormatException
            Return Nothing
        End Try
        Dim t As Type = Nothing
        If m_byGuid.TryGetValue(g, t) Then Return t
        Return Nothing
    End Function

    ''' <summary>The class with a ProgID ("DORDEZO.clsToolbarHEM") or CLSID ("{...}"); Nothing if none.</summary>
    Public Function TypeOfID(ByVal id As String) As Type
        If String.IsNullOrEmpty(id) Then Return Nothing
        If id.StartsWith("{") Then Return TypeOfKey(id)
        Dim t As Type = Nothing
        If m_byProgID.TryGetValue(id, t) Then Return t
        Return Nothing
    End Function
End Class
