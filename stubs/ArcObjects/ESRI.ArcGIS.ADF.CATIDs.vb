' Stand-in for the ArcGIS host's ESRI.ArcGIS.ADF.CATIDs component categories (not the host's code).
Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>The component categories and the class registry keys registered in each one.</summary>
    Public NotInheritable Class ComponentCategories
        Private Shared ReadOnly s_registered As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

        Private Sub New()
        End Sub

        ''' <summary>The registry keys registered in a category, in registration order (a copy).</summary>
        Public Shared Function Registered(ByVal category As String) As List(Of String)
            SyncLock s_registered
                Dim keys As List(Of String) = Nothing
                If s_registered.TryGetValue(category, keys) Then Return New List(Of String)(keys)
                Return New List(Of String)
            End SyncLock
        End Function

        ''' <summary>The classes registered in a category, in registration order: each registry key
        ''' ends in the class's "{CLSID}", found among the classes the host can create. A key naming no
        ''' loaded class is left out.</summary>
        Public Shared Function RegisteredTypes(ByVal category As String) As List(Of Type)
            Dim lTypes As New List(Of Type)
            For Each sKey As String In Registered(category)
                Dim i As Integer = sKey.LastIndexOf("{"c)
                If i < 0 Then Continue For
                Dim t As Type = ESRI.ArcGIS.Framework.HostClasses.Resolve(sKey.Substring(i))
                If t IsNot Nothing AndAlso Not lTypes.Contains(t) Then lTypes.Add(t)
            Next
            Return lTypes
        End Function

        Friend Shared Sub Add(ByVal category As String, ByVal regKey As String)
            SyncLock s_registered
                Dim keys As List(Of String) = Nothing
                If Not s_registered.TryGetValue(category, keys) Then
                    keys = New List(Of String)
                    s_registered.Add(category, keys)
                End If
                If Not keys.Exists(Function(k) String.Equals(k, regKey, StringComparison.OrdinalIgnoreCase)) Then keys.Add(regKey)
            End SyncLock
        End Sub

        Friend Shared Sub Remove(ByVal category As String, ByVal regKey As String)
            SyncLock s_registered
                Dim keys As List(Of String) = Nothing
                If s_registered.TryGetValue(category, keys) Then keys.RemoveAll(Function(k) String.Equals(k, regKey, StringComparison.OrdinalIgnoreCase))
            End SyncLock
        End Sub
    End Class

    ''' <summary>Register/Unregister for one category, named by the class TCategory that inherits this.</summary>
    Public MustInherit Class ComponentCategory(Of TCategory)
        Public Shared Sub Register(ByVal regKey As String)
            ComponentCategories.Add(GetType(TCategory).Name, regKey)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
            ComponentCategories.Remove(GetType(TCategory).Name, regKey)
        End Sub
    End Class

    ''' <summary>ArcMap commands category.</summary>
    Public NotInheritable Class MxCommands : Inherits ComponentCategory(Of MxCommands) : End Class

    ''' <summary>ArcMap command bars category.</summary>
    Public NotInheritable Class MxCommandBars : Inherits ComponentCategory(Of MxCommandBars) : End Class

    ''' <summary>ArcCatalog commands category.</summary>
    Public NotInheritable Class GxCommands : Inherits ComponentCategory(Of GxCommands) : End Class

    ''' <summary>ArcCatalog command bars category.</summary>
    Public NotInheritable Class GxCommandBars : Inherits ComponentCategory(Of GxCommandBars) : End Class

    ''' <summary>Editor extensions category.</summary>
    Public NotInheritable Class EditorExtensions : Inherits ComponentCategory(Of EditorExtensions) : End Class

End Namespace
