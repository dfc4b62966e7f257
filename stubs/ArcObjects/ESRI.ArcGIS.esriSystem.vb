' Stand-in for the ArcGIS host's ESRI.ArcGIS.esriSystem library (not the host's code).
Namespace ESRI.ArcGIS.esriSystem

    Public Interface IArray
    End Interface

    Public Interface IClone
    End Interface

    Public Interface IPropertySet
    End Interface

    Public Interface ISet
    End Interface

    Public Interface IUID
    End Interface

    Public Interface IStringArray
    End Interface

    Public Interface IExtension
        ReadOnly Property Name() As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

    Public Interface ITrackCancel
    End Interface

    Public Class Array
    End Class

    Public Class ArrayClass
        Inherits Array
    End Class

    Public Class PropertySet
    End Class

    Public Class [Set]
    End Class

    Public Class SetClass
        Inherits [Set]
    End Class

    Public Class UID
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Class StrArray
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

    Public Enum esriDrawPhase
        esriDPGeography = 0
    End Enum

    Public Enum esriUnitSystem
        esriMetric = 0
    End Enum

End Namespace
