' Keeps feature classes in a string-keyed map built on DictionaryBase, with typed read, add,
' lookup and removal that pass through to its inner hashtable.
Imports ESRI.ArcGIS.Geodatabase

Public Class clsEventFCDictionary
  Inherits System.Collections.DictionaryBase

  ''' <summary>
  ''' Reading a missing key returns Nothing instead of throwing; setting adds the key or replaces
  ''' its value.
  ''' </summary>
  Default Public Property item(ByVal key As String) As IFeatureClass
    Get
      Return DirectCast(Dictionary.Item(key), IFeatureClass)
    End Get
    Set(ByVal value As IFeatureClass)
      Dictionary.Item(key) = value
    End Set
  End Property

  ''' <summary>
  ''' The keys and values come from a hashtable, so their order is not defined.
  ''' </summary>
  ReadOnly Property Keys() As System.Collections.ICollection
    Get
      Return Dictionary.Keys()
    End Get
  End Property

  ReadOnly Property Values() As System.Collections.ICollection
    Get
      Return Dictionary.Values()
    End Get
  End Property
  ''' <summary>
  ''' Throws if the key is already present, unlike the item setter, which overwrites.
  ''' </summary>
  Sub Add(ByVal key As String, ByVal value As IFeatureClass)
    Dictionary.Add(key, value)
  End Sub

  Protected Overrides Sub OnInsert(ByVal key As [Object], ByVal value As [Object])
    Try
      If Not TypeOf key Is String Then
      End If
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub

  Function Contains(ByVal key As String) As Boolean
    Return Dictionary.Contains(key)
  End Function
  ''' <summary>
  ''' Removing a key that is absent does nothing.
  ''' </summary>
  Sub Remove(ByVal key As String)
    Dictionary.Remove(key)
  End Sub

  Sub RemoveAll()
    Dictionary.Clear()
  End Sub

  Protected Overrides Sub OnRemove(ByVal key As [Object], ByVal value As [Object])
  End Sub

  Protected Overrides Sub OnSet(ByVal key As [Object], ByVal oldValue As [Object], ByVal newValue As [Object])
  End Sub

  Protected Overrides Sub OnValidate(ByVal key As Object, ByVal value As Object)
  End Sub

End Class
