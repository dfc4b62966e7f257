' Stand-in for the ArcGIS host: geometry to and from text, keeping Z and M, for the workspace file (not the host's code).
Imports System.Globalization
Imports System.Text

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>
    ''' The stand-in's own WKT dialect. Tags: POINT, MULTIPOINT, MULTILINESTRING (a polyline, one list
    ''' per path), POLYGON (a polygon, EVERY ring in part order, closed), ENVELOPE (xmin ymin, xmax ymax),
    ''' GEOMETRYCOLLECTION (a bag). After the tag, "Z", "M" or "ZM" tells which ordinates follow X Y
    ''' (written when the geometry is aware of them or holds such values; reading sets the awareness).
    ''' Numbers are invariant round-trip doubles, NaN written "NaN". Empty shapes are "TAG EMPTY".
    ''' </summary>
    Friend Module GeometryWkt

        Friend Function ToWkt(ByVal g As IGeometry) As String
            If g Is Nothing Then Return Nothing
            Dim sb As New StringBuilder
            Write(g, sb)
            Return sb.ToString()
        End Function

        Friend Function FromWkt(ByVal s As String) As IGeometry
            If s Is Nothing OrElse s.Trim().Length = 0 Then Return Nothing
            Dim r As New Reader(s)
            Dim g As IGeometry = r.ReadGeometry()
            If Not r.AtEnd Then Throw New FormatException("WKT: text after the geometry in """ & s & """.")
            Return g
        End Function

        Private Function Num(ByVal d As Double) As String
            ' The "R" format gives a string that parses back to the same double, and with the
            ' invariant culture a NaN ordinate comes out as "NaN", which OGC WKT has no number
            ' form for.
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End Function

        Private Sub Write(ByVal g As IGeometry, ByVal sb As StringBuilder)
            If TypeOf g Is Point Then
                Dim p As Point = DirectCast(g, Point)
                Dim bZ As Boolean = p.m_ZAware OrElse Not Double.IsNaN(p.V.Z)
                Dim bM As Boolean = p.m_MAware OrElse Not Double.IsNaN(p.V.M)
                sb.Append("POINT").Append(Tag(bZ, bM))
                If p.Empty Then
                    sb.Append(" EMPTY")
                Else
                    sb.Append(" (") : Coord(p.V, bZ, bM, sb) : sb.Append(")")
                End If
            ElseIf TypeOf g Is PartGeometry Then
                Dim pg As PartGeometry = DirectCast(g, PartGeometry)
                Dim bZ As Boolean = pg.m_ZAware, bM As Boolean = pg.m_MAware
                For Each v As Vtx In pg.AllVertices()
                    If Not Double.IsNaN(v.Z) Then bZ = True
                    If Not Double.IsNaN(v.M) Then bM = True
                Next
                Select Case pg.Kind
                    Case esriGeometryType.esriGeometryMultipoint : sb.Append("MULTIPOINT")
                    Case esriGeometryType.esriGeometryPolyline : sb.Append("MULTILINESTRING")
                    ' Every part falls to this branch and is written as one ring of a single
                    ' POLYGON, while in OGC WKT every ring after the first in a POLYGON is a hole
                    ' of that polygon, so a standard reader would take a multi-part polygon
                    ' written here as one shape with holes.
                    Case Else : sb.Append("POLYGON")
                End Select
                sb.Append(Tag(bZ, bM))
                If pg.Parts.Count = 0 Then
                    sb.Append(" EMPTY")
                    Return
                End If
                sb.Append(" (")
                For i As Integer = 0 To pg.Parts.Count - 1
                    If i > 0 Then sb.Append(", ")
                    sb.Append("(")
                    For j As Integer = 0 To pg.Parts(i).Count - 1
                        If j > 0 Then sb.Append(", ")
                        Coord(pg.Parts(i)(j), bZ, bM, sb)
                    Next
                    sb.Append(")")
                Next
                sb.Append(")")
            ElseIf TypeOf g Is Envelope Then
                Dim e As Envelope = DirectCast(g, Envelope)
                If e.Empty Then
                    sb.Append("ENVELOPE EMPTY")
                Else
                    ' ENVELOPE is not an OGC WKT geometry tag, so this text and its two-corner
                    ' form belong to this dialect only.
                    sb.Append("ENVELOPE (").Append(Num(e.XMin)).Append(" ").Append(Num(e.YMin)).Append(", ") _
                      .Append(Num(e.XMax)).Append(" ").Append(Num(e.YMax)).Append(")")
                End If
            ElseIf TypeOf g Is GeometryBag Then
                Dim pBag As GeometryBag = DirectCast(g, GeometryBag)
                sb.Append("GEOMETRYCOLLECTION")
                If pBag.Items.Count = 0 Then
                    sb.Append(" EMPTY")
                    Return
                End If
                sb.Append(" (")
                For i As Integer = 0 To pBag.Items.Count - 1
                    If i > 0 Then sb.Append(", ")
                    Write(pBag.Items(i), sb)
                Next
                sb.Append(")")
            Else
                Throw New ArgumentException("WKT: cannot write a " & TypeName(g) & ".")
            End If
        End Sub

        Private Function Tag(ByVal bZ As Boolean, ByVal bM As Boolean) As String
            If bZ AndAlso bM Then Return " ZM"
            If bZ Then Return " Z"
            If bM Then Return " M"
            Return ""
        End Function

        Private Sub Coord(ByVal v As Vtx, ByVal bZ As Boolean, ByVal bM As Boolean, ByVal sb As StringBuilder)
            sb.Append(Num(v.X)).Append(" ").Append(Num(v.Y))
            If bZ Then sb.Append(" ").Append(Num(v.Z))
            If bM Then sb.Append(" ").Append(Num(v.M))
        End Sub

        ''' <summary>Reads the dialect written above.</summary>
        Private Class Reader
            Private ReadOnly m_Tokens As New List(Of String)
            Private m_Pos As Integer

            Friend Sub New(ByVal s As String)
                Dim cur As New StringBuilder
                For Each c As Char In s
                    If c = "("c OrElse c = ")"c OrElse c = ","c OrElse Char.IsWhiteSpace(c) Then
                        If cur.Length > 0 Then m_Tokens.Add(cur.ToString()) : cur.Clear()
                        If Not Char.IsWhiteSpace(c) Then m_Tokens.Add(c.ToString())
                    Else
                        cur.Append(c)
                    End If
                Next
                If cur.Length > 0 Then m_Tokens.Add(cur.ToString())
            End Sub

            Friend ReadOnly Property AtEnd As Boolean
                Get
                    Return m_Pos >= m_Tokens.Count
                End Get
            End Property

            Private Function Peek() As String
                If AtEnd Then Return ""
                Return m_Tokens(m_Pos)
            End Function

            Private Function Take() As String
                If AtEnd Then Throw New FormatException("WKT: the text ends too soon.")
                m_Pos += 1
                Return m_Tokens(m_Pos - 1)
            End Function

            Private Sub Expect(ByVal t As String)
                Dim s As String = Take()
                If s <> t Then Throw New FormatException("WKT: """ & t & """ expected, """ & s & """ found.")
            End Sub

            Friend Function ReadGeometry() As IGeometry
                Dim sType As String = Take().ToUpperInvariant()
                Dim bZ As Boolean = False, bM As Boolean = False
                Select Case Peek().ToUpperInvariant()
                    Case "Z" : bZ = True : Take()
                    Case "M" : bM = True : Take()
                    Case "ZM" : bZ = True : bM = True : Take()
                End Select
                Dim bEmpty As Boolean = (Peek().ToUpperInvariant() = "EMPTY")
                If bEmpty Then Take()
                Select Case sType
                    Case "POINT"
                        Dim p As New Point
                        p.m_ZAware = bZ : p.m_MAware = bM
                        If Not bEmpty Then
                            Expect("(") : p.V = ReadCoord(bZ, bM) : Expect(")")
                        End If
                        Return p
                    Case "MULTIPOINT", "MULTILINESTRING", "LINESTRING", "POLYGON"
                        Dim g As PartGeometry
                        If sType = "MULTIPOINT" Then
                            g = New Multipoint
                        ElseIf sType = "POLYGON" Then
                            g = New Polygon
                        Else
                            g = New Polyline
                        End If
                        g.m_ZAware = bZ : g.m_MAware = bM
                        If bEmpty Then Return g
                        Expect("(")
                        If sType = "LINESTRING" Then
                            g.Parts.Add(ReadCoordList(bZ, bM))
                            Return g
                        End If
                        Do
                            If sType = "MULTIPOINT" AndAlso Peek() <> "(" Then
                                g.Parts.Add(New List(Of Vtx) From {ReadCoord(bZ, bM)})
                            Else
                                Expect("(")
                                g.Parts.Add(ReadCoordList(bZ, bM))
                            End If
                            Dim s As String = Take()
                            If s = ")" Then Exit Do
                            If s <> "," Then Throw New FormatException("WKT: "","" or "")"" expected, """ & s & """ found.")
                        Loop
                        Return g
                    Case "ENVELOPE"
                        Dim e As New Envelope
                        If Not bEmpty Then
                            Expect("(")
                            Dim a As Vtx = ReadCoord(False, False)
                            Expect(",")
                            Dim b As Vtx = ReadCoord(False, False)
                            Expect(")")
                            e.PutCoords(a.X, a.Y, b.X, b.Y)
                        End If
                        Return e
                    Case "GEOMETRYCOLLECTION"
                        Dim pBag As New GeometryBag
                        If bEmpty Then Return pBag
                        Expect("(")
                        Do
                            pBag.Items.Add(ReadGeometry())
                            Dim s As String = Take()
                            If s = ")" Then Exit Do
                            If s <> "," Then Throw New FormatException("WKT: "","" or "")"" expected, """ & s & """ found.")
                        Loop
                        Return pBag
                    Case Else
                        Throw New FormatException("WKT: unknown geometry """ & sType & """.")
                End Select
            End Function

            ''' <summary>Coordinates up to and including the closing parenthesis (the opening one already read).</summary>
            Private Function ReadCoordList(ByVal bZ As Boolean, ByVal bM As Boolean) As List(Of Vtx)
                Dim l As New List(Of Vtx)
                If Peek() = ")" Then Take() : Return l
                Do
                    l.Add(ReadCoord(bZ, bM))
                    Dim s As String = Take()
                    If s = ")" Then Exit Do
                    If s <> "," Then Throw New FormatException("WKT: "","" or "")"" expected, """ & s & """ found.")
                Loop
                Return l
            End Function

            Private Function ReadCoord(ByVal bZ As Boolean, ByVal bM As Boolean) As Vtx
                Dim v As New Vtx(Double.NaN, Double.NaN, Double.NaN, Double.NaN)
                v.X = ReadNum()
                v.Y = ReadNum()
                If bZ Then v.Z = ReadNum()
                If bM Then v.M = ReadNum()
                Return v
            End Function

            Private Function ReadNum() As Double
                Dim s As String = Take()
                Dim d As Double
                If Not Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                    Throw New FormatException("WKT: number expected, """ & s & """ found.")
                End If
                Return d
            End Function
        End Class

    End Module

End Namespace
