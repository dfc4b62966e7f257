' Stand-in for the ArcGIS host's spatial references (not the host's code): codes, names and definitions kept.
Namespace ESRI.ArcGIS.Geometry

    ''' <summary>What every spatial reference of the stand-in keeps: its factory code, name and precision flag.</summary>
    Public MustInherit Class SpatialReferenceBase
        Implements ISpatialReference2, IControlPrecision2

        Friend m_Code As Integer
        Friend m_Name As String = ""
        Private m_IsHighPrecision As Boolean = True

        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
            Get
                Return m_Code
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public Property IsHighPrecision As Boolean Implements IControlPrecision2.IsHighPrecision
            Get
                Return m_IsHighPrecision
            End Get
            Set(value As Boolean)
                m_IsHighPrecision = value
            End Set
        End Property
    End Class

    Public Class GeographicCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IGeographicCoordinateSystem
    End Class

    ''' <summary>A projected system; one made with Define keeps its geographic system, unit, projection and parameters (factory code 0).</summary>
    Public Class ProjectedCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IProjectedCoordinateSystem, IProjectedCoordinateSystemEdit

        Friend m_GCS As IGeographicCoordinateSystem
        Friend m_Unit As ILinearUnit
        Friend m_Projection As IProjection
        Friend ReadOnly m_Parameters As New List(Of IParameter)

        Public Sub Define(Optional ByRef Name As Object = Nothing, Optional ByRef [Alias] As Object = Nothing, Optional ByRef abbreviation As Object = Nothing, Optional ByRef remarks As Object = Nothing, Optional ByRef usage As Object = Nothing, Optional ByRef geographicCoordinateSystem As Object = Nothing, Optional ByRef projectedUnit As Object = Nothing, Optional ByRef projection As Object = Nothing, Optional ByRef parameters As Object = Nothing) Implements IProjectedCoordinateSystemEdit.Define
            If Given(Name) Then m_Name = CStr(Name)
            If Given(geographicCoordinateSystem) Then m_GCS = CType(geographicCoordinateSystem, IGeographicCoordinateSystem)
            If Given(projectedUnit) Then m_Unit = CType(projectedUnit, ILinearUnit)
            If Given(projection) Then m_Projection = CType(projection, IProjection)
            If Given(parameters) Then
                m_Parameters.Clear()
                For Each p As Object In CType(parameters, IEnumerable)
                    If p IsNot Nothing Then m_Parameters.Add(CType(p, IParameter))
                Next
            End If
            m_Code = 0
        End Sub

        Private Shared Function Given(ByVal o As Object) As Boolean
            Return o IsNot Nothing AndAlso Not TypeOf o Is System.Reflection.Missing
        End Function

        ''' <summary>The value of the parameter of the given type (dDefault when absent).</summary>
        Friend Function ParameterValue(ByVal iType As Integer, ByVal dDefault As Double) As Double
            For Each p As IParameter In m_Parameters
                If TypeOf p Is Parameter AndAlso DirectCast(p, Parameter).m_Code = iType Then Return p.Value
            Next
            Return dDefault
        End Function
    End Class

    Public Class ProjectedCoordinateSystemClass
        Inherits ProjectedCoordinateSystem
    End Class

    Public Class LinearUnit
        Implements ILinearUnit
        Friend m_Code As Integer
        Friend m_Name As String = ""
    End Class

    Public Class Projection
        Implements IProjection
        Friend m_Code As Integer
        Friend m_Name As String = ""
    End Class

    Public Class Parameter
        Implements IParameter
        Friend m_Code As Integer
        Friend m_Name As String = ""
        Private m_Value As Double

        Public Property Value As Double Implements IParameter.Value
            Get
                Return m_Value
            End Get
            Set(value As Double)
                m_Value = value
            End Set
        End Property
    End Class

    ''' <summary>Makes the systems, units, projections and parameters by their codes; the name is the code's enum name.</summary>
    Public Class SpatialReferenceEnvironment
        Implements ISpatialReferenceFactory2

        Public Function CreateProjection(projectionType As Integer) As IProjection Implements ISpatialReferenceFactory.CreateProjection
            Return New Projection With {.m_Code = projectionType, .m_Name = SpatialReferences.CodeName(GetType(esriSRProjectionType), projectionType)}
        End Function

        Public Function CreateUnit(unitType As Integer) As ILinearUnit Implements ISpatialReferenceFactory.CreateUnit
            Return New LinearUnit With {.m_Code = unitType, .m_Name = SpatialReferences.CodeName(GetType(esriSRUnitType), unitType)}
        End Function

        Public Function CreateGeographicCoordinateSystem(gcsType As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory.CreateGeographicCoordinateSystem
            Return New GeographicCoordinateSystem With {.m_Code = gcsType, .m_Name = SpatialReferences.CodeName(GetType(esriSRGeoCSType), gcsType)}
        End Function

        Public Function CreateParameter(parameterType As Integer) As IParameter Implements ISpatialReferenceFactory.CreateParameter
            Return New Parameter With {.m_Code = parameterType, .m_Name = SpatialReferences.CodeName(GetType(esriSRParameterType), parameterType)}
        End Function
    End Class

    Public Class SpatialReferenceEnvironmentClass
        Inherits SpatialReferenceEnvironment
    End Class

    ''' <summary>Project between spatial references, and the plumbing other parts of the stand-in use.</summary>
    Friend Module SpatialReferences

        ''' <summary>Mean earth radius of the GRS 1980 ellipsoid (2a+b)/3, metres: the sphere the azimuthal projection uses.</summary>
        Friend Const EarthRadius As Double = 6371008.7714

        ''' <summary>The system of a factory code (as the workspace file keeps it): geographic for the codes of esriSRGeoCSType, projected for the others.</summary>
        Friend Function FromFactoryCode(ByVal iCode As Integer) As ISpatialReference
            If [Enum].IsDefined(GetType(esriSRGeoCSType), iCode) Then Return New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(iCode)
            Return New ProjectedCoordinateSystem With {.m_Code = iCode}
        End Function

        Friend Function CodeName(ByVal tEnum As Type, ByVal iCode As Integer) As String
            Dim s As String = [Enum].GetName(tEnum, iCode)
            If s Is Nothing Then Return "Code " & iCode
            Dim i As Integer = s.IndexOf("_"c)
            Return If(i >= 0, s.Substring(i + 1), s)
        End Function

        ''' <summary>True when a and b are the same system: the same object, the same non-zero factory code, or the same definition.</summary>
        Friend Function SameSystem(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            If a Is b Then Return True
            If a Is Nothing OrElse b Is Nothing Then Return False
            If a.GetType() IsNot b.GetType() AndAlso Not (TypeOf a Is ProjectedCoordinateSystem AndAlso TypeOf b Is ProjectedCoordinateSystem) Then Return False
            If a.FactoryCode <> 0 OrElse b.FactoryCode <> 0 Then Return a.FactoryCode = b.FactoryCode
            Dim pa As ProjectedCoordinateSystem = TryCast(a, ProjectedCoordinateSystem)
            Dim pb As ProjectedCoordinateSystem = TryCast(b, ProjectedCoordinateSystem)
            If pa Is Nothing OrElse pb Is Nothing Then Return TypeOf a Is SpatialReferenceBase AndAlso DirectCast(a, SpatialReferenceBase).Name = DirectCast(b, SpatialReferenceBase).Name
            If Not SameSystem(pa.m_GCS, pb.m_GCS) Then Return False
            If Code(pa.m_Projection) <> Code(pb.m_Projection) OrElse pa.m_Parameters.Count <> pb.m_Parameters.Count Then Return False
            For i As Integer = 0 To pa.m_Parameters.Count - 1
                If pa.m_Parameters(i).Value <> pb.m_Parameters(i).Value Then Return False
            Next
            Return True
        End Function

        Private Function Code(ByVal p As IProjection) As Integer
            If TypeOf p Is Projection Then Return DirectCast(p, Projection).m_Code
            Return -1
        End Function

        ''' <summary>
        ''' Same system (or no system known on either side): the geometry only takes the new reference.
        ''' From a geographic system (degrees) to an azimuthal equidistant system defined on the same
        ''' geographic system: each vertex is projected on a sphere of EarthRadius metres, centred on the
        ''' central meridian and on the definition's latitude of origin (0 if none).
        ''' Other pairs of systems are not part of the stand-in.
        ''' </summary>
        Friend Sub Project(ByVal g As GeometryBase, ByVal target As ISpatialReference)
            If target Is Nothing Then Return
            If g.m_SR Is Nothing OrElse SameSystem(g.m_SR, target) Then
                g.m_SR = target
                Return
            End If
            Dim pcs As ProjectedCoordinateSystem = TryCast(target, ProjectedCoordinateSystem)
            If TypeOf g.m_SR Is IGeographicCoordinateSystem AndAlso pcs IsNot Nothing AndAlso _
               Code(pcs.m_Projection) = esriSRProjectionType.esriSRProjection_AzimuthalEquidistant AndAlso _
               SameSystem(g.m_SR, pcs.m_GCS) Then
                Dim lon0 As Double = pcs.ParameterValue(esriSRParameterType.esriSRParameter_CentralMeridian, 0)
                Dim lat0 As Double = pcs.ParameterValue(esriSRParameterType.esriSRParameter_LatitudeOfOrigin, 0)
                Transform(g, Function(v As Vtx) AzimuthalEquidistant(v, lon0, lat0))
                g.m_SR = target
                Return
            End If
            ' Every pair of systems that the two branches above do not handle ends here with
            ' NotSupportedException, whereas ArcObjects' Project reprojects geometries between the
            ' projected and geographic systems it supports.
            Throw New NotSupportedException("Project: the stand-in does not reproject from " & Describe(g.m_SR) & " to " & Describe(target) & ".")
        End Sub

        Private Function Describe(ByVal sr As ISpatialReference) As String
            If TypeOf sr Is SpatialReferenceBase Then Return """" & DirectCast(sr, SpatialReferenceBase).Name & """ (" & sr.FactoryCode & ")"
            Return TypeName(sr)
        End Function

        Friend Function AzimuthalEquidistant(ByVal v As Vtx, ByVal lon0 As Double, ByVal lat0 As Double) As Vtx
            Const D2R As Double = Math.PI / 180
            Dim phi As Double = v.Y * D2R, phi0 As Double = lat0 * D2R, dl As Double = (v.X - lon0) * D2R
            Dim cosc As Double = Math.Sin(phi0) * Math.Sin(phi) + Math.Cos(phi0) * Math.Cos(phi) * Math.Cos(dl)
            cosc = Math.Max(-1, Math.Min(1, cosc))
            Dim c As Double = Math.Acos(cosc)
            Dim k As Double = If(c = 0, 1, c / Math.Sin(c))
            Dim x As Double = EarthRadius * k * Math.Cos(phi) * Math.Sin(dl)
            Dim y As Double = EarthRadius * k * (Math.Cos(phi0) * Math.Sin(phi) - Math.Sin(phi0) * Math.Cos(phi) * Math.Cos(dl))
            Return New Vtx(x, y, v.Z, v.M)
        End Function

        Private Sub Transform(ByVal g As IGeometry, ByVal f As Func(Of Vtx, Vtx))
            If TypeOf g Is Point Then
                Dim p As Point = DirectCast(g, Point)
                If Not p.Empty Then p.V = f(p.V)
            ElseIf TypeOf g Is PartGeometry Then
                For Each part As List(Of Vtx) In DirectCast(g, PartGeometry).Parts
                    For i As Integer = 0 To part.Count - 1
                        part(i) = f(part(i))
                    Next
                Next
            ElseIf TypeOf g Is Envelope Then
                Dim e As Envelope = DirectCast(g, Envelope)
                If e.Empty Then Return
                Dim a As Vtx = f(New Vtx(e.XMin, e.YMin, Double.NaN, Double.NaN))
                Dim b As Vtx = f(New Vtx(e.XMax, e.YMax, Double.NaN, Double.NaN))
                e.PutCoords(a.X, a.Y, b.X, b.Y)
            ElseIf TypeOf g Is GeometryBag Then
                For Each item As IGeometry In DirectCast(g, GeometryBag).Items
                    Transform(item, f)
                Next
            End If
        End Sub
    End Module

End Namespace
