' Stand-in for the ArcGIS host's ESRI.ArcGIS.esriSystem library (not the host's code).
Namespace ESRI.ArcGIS.esriSystem

    ''' <summary>
    ''' The stub's IArray has only Count, Element, Add and RemoveAll; ArcObjects' IArray also has
    ''' Insert and Remove, so code that calls them cannot build against this stub.
    ''' </summary>
    Public Interface IArray
        ReadOnly Property Count() As Integer
        ReadOnly Property Element(ByVal index As Integer) As Object
        Sub Add(ByVal unk As Object)
        Sub RemoveAll()
    End Interface

    Public Interface IClone
        Function Clone() As IClone
        Function IsEqual(ByVal other As IClone) As Boolean
    End Interface

    Public Interface IPropertySet
        Sub SetProperty(ByVal name As String, ByVal value As Object)
        Function GetProperty(ByVal name As String) As Object
    End Interface

    ''' <summary>
    ''' ArcObjects' ISet also has Remove, RemoveAll and Find, which this stub leaves out.
    ''' </summary>
    Public Interface ISet
        ReadOnly Property Count() As Integer
        Sub Add(ByVal unk As Object)
        Function [Next]() As Object
        Sub Reset()
    End Interface

    Public Interface IUID
        Property Value() As Object
        Property SubType() As Integer
    End Interface

    Public Interface IStringArray
        ReadOnly Property Count() As Integer
        ReadOnly Property Element(ByVal index As Integer) As String
        Sub Add(ByVal s As String)
        Sub RemoveAll()
    End Interface

    Public Interface IExtension
        ReadOnly Property Name() As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

    Public Interface ITrackCancel
    End Interface

    ''' <summary>Reports progress of a long operation (message and steps).</summary>
    Public Interface IProgressor
        Property Message() As String
        Sub [Step]()
    End Interface

    Public Interface IUnitConverter
        Function ConvertUnits(ByVal dValue As Double, ByVal inUnits As ESRI.ArcGIS.Geometry.esriUnits, ByVal outUnits As ESRI.ArcGIS.Geometry.esriUnits) As Double
    End Interface

    ''' <summary>Converts lengths between feet and metres; a value in unknown units stays as it is.</summary>
    Public Class UnitConverter
        Implements IUnitConverter

        Public Function ConvertUnits(ByVal dValue As Double, ByVal inUnits As ESRI.ArcGIS.Geometry.esriUnits, ByVal outUnits As ESRI.ArcGIS.Geometry.esriUnits) As Double Implements IUnitConverter.ConvertUnits
            If inUnits = outUnits OrElse inUnits = ESRI.ArcGIS.Geometry.esriUnits.esriUnknownUnits OrElse outUnits = ESRI.ArcGIS.Geometry.esriUnits.esriUnknownUnits Then Return dValue
            Return dValue * Metres(inUnits) / Metres(outUnits)
        End Function

        Private Shared Function Metres(ByVal units As ESRI.ArcGIS.Geometry.esriUnits) As Double
            Select Case units
                Case ESRI.ArcGIS.Geometry.esriUnits.esriFeet : Return 0.3048
                Case ESRI.ArcGIS.Geometry.esriUnits.esriMeters : Return 1
            End Select
            ' Only feet and metres have a factor here, so any other known unit throws, unlike
            ' ArcObjects' UnitConverter, which converts between all its units; 10 feet to metres
            ' gives 10 × 0.3048 / 1 = 3.048.
            Throw New NotSupportedException("UnitConverter: the stand-in converts feet and metres only, not " & units.ToString() & ".")
        End Function
    End Class

    ''' <summary>An ordered list of objects.</summary>
    Public Class Array
        Implements IArray
        Private ReadOnly m_items As New List(Of Object)

        Public ReadOnly Property Count() As Integer Implements IArray.Count
            Get
                Return m_items.Count
            End Get
        End Property
        Public ReadOnly Property Element(ByVal index As Integer) As Object Implements IArray.Element
            Get
                Return m_items(index)
            End Get
        End Property
        Public Sub Add(ByVal unk As Object) Implements IArray.Add
            m_items.Add(unk)
        End Sub
        Public Sub RemoveAll() Implements IArray.RemoveAll
            m_items.Clear()
        End Sub
    End Class

    Public Class ArrayClass
        Inherits Array
    End Class

    ''' <summary>Named values; names are compared without regard to case.</summary>
    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly m_values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub SetProperty(ByVal name As String, ByVal value As Object) Implements IPropertySet.SetProperty
            m_values(name) = value
        End Sub
        Public Function GetProperty(ByVal name As String) As Object Implements IPropertySet.GetProperty
            Dim value As Object = Nothing
            If Not m_values.TryGetValue(name, value) Then
                Throw New KeyNotFoundException("PropertySet has no property named '" & name & "'.")
            End If
            Return value
        End Function
    End Class

    ''' <summary>A read cursor over a list, what the stand-in's enumerators share: Next hands out the
    ''' items in order, then the type's default (Nothing, 0 for a number); Reset starts again.</summary>
    Friend Class ListCursor(Of T)
        Friend ReadOnly Items As List(Of T)
        Private m_next As Integer

        Friend Sub New(ByVal pItems As List(Of T))
            Items = pItems
        End Sub

        Friend Function [Next]() As T
            If m_next >= Items.Count Then Return Nothing
            m_next += 1
            Return Items(m_next - 1)
        End Function

        Friend Sub Reset()
            m_next = 0
        End Sub
    End Class

    ''' <summary>An unordered collection of distinct objects with a read cursor (Reset/Next).</summary>
    Public Class [Set]
        Implements ISet
        Private ReadOnly m_items As New ListCursor(Of Object)(New List(Of Object))

        Public ReadOnly Property Count() As Integer Implements ISet.Count
            Get
                Return m_items.Items.Count
            End Get
        End Property
        Public Sub Add(ByVal unk As Object) Implements ISet.Add
            If Not m_items.Items.Contains(unk) Then m_items.Items.Add(unk)
        End Sub
        Public Function [Next]() As Object Implements ISet.Next
            Return m_items.Next()
        End Function
        Public Sub Reset() Implements ISet.Reset
            m_items.Reset()
        End Sub
    End Class

    Public Class SetClass
        Inherits [Set]
    End Class

    ''' <summary>Identifies a class by its GUID or ProgID (Value), and an optional subtype.</summary>
    Public Class UID
        Implements IUID

        Public Property Value() As Object Implements IUID.Value
        Public Property SubType() As Integer Implements IUID.SubType
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    ''' <summary>An ordered list of strings.</summary>
    Public Class StrArray
        Implements IStringArray
        Private ReadOnly m_items As New List(Of String)

        Public ReadOnly Property Count() As Integer Implements IStringArray.Count
            Get
                Return m_items.Count
            End Get
        End Property
        Public ReadOnly Property Element(ByVal index As Integer) As String Implements IStringArray.Element
            Get
                Return m_items(index)
            End Get
        End Property
        Public Sub Add(ByVal s As String) Implements IStringArray.Add
            m_items.Add(s)
        End Sub
        Public Sub RemoveAll() Implements IStringArray.RemoveAll
            m_items.Clear()
        End Sub
    End Class

    Public Class StrArrayClass
        Inherits StrArray
    End Class

    Public Structure tagRECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    ''' <summary>
    ''' Only the geography phase is declared here; ArcObjects' esriDrawPhase also has annotation and
    ''' selection phases.
    ''' </summary>
    Public Enum esriDrawPhase
        esriDPGeography = 0
    End Enum

    Public Enum esriUnitSystem
        esriMetric = 0
    End Enum

End Namespace
