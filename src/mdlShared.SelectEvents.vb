' Turns the features a user selected on the map into candidate entries with readable descriptions,
' then passes them to a chooser picked by the edit task in the task combo box. SelEvents walks the
' set once and builds one clsCandidate per feature, taking Route and ID from ReachCode, ID and
' Permanent_Identifier fields. Its description layout depends on geometry type and on whether the
' class is a multi-event, flowline, waterbody or NHD point class, and GetDisplayFieldValue adds a
' segment from the layer's display field. The task branch sets the shared SelEventComplete,
' ChangeWaterbody and UpdateAreaEventClass values. Branches that exit early skip the final switch
' to the sketch tool.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.EditorExt
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.Windows.forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Drawing

Partial Module mdlShared


#Region "Shared Variables"

#End Region


    Public Sub SelEvents(ByVal pSetEvents As ESRI.ArcGIS.esriSystem.[Set])
        '------------------------------------------------------------
        'Procedure to keep track of Events selected by user on screen
        '------------------------------------------------------------
        Try
            ' Stores the current Application in GetHEMApp before any feature is read.
            GetHEMApp = Application
            Dim pCandidate As clsCandidate
            Dim pSelEvents As Collection
            Dim pDS As IDataset
            ' A fresh collection on every call; candidates are added without keys, so the same
            ' feature appearing twice in the set would give two entries.
            pSelEvents = New Collection
            Dim pFeature As IFeature
            Dim pFC As IFeatureClass
            Dim KEY As String
            Dim sSourceFID As String
            Dim strDisplayFieldValue As String = ""
            Dim strComID As String

            '''''Loop through all the features
            pSetEvents.Reset()
            ' An empty set leaves the loop at once, and the empty collection still goes to the
            ' task branch below.
            pFeature = pSetEvents.Next
            Do Until pFeature Is Nothing
                strDisplayFieldValue = "" 'verified code change HEM3.9
                pCandidate = New clsCandidate
                pCandidate.Feature = pFeature

                ' Route is assigned only when the class has a ReachCode field; otherwise it keeps
                ' whatever clsCandidate starts with.
                If pFeature.Fields.FindField("ReachCode") > -1 Then
                    KEY = pFeature.Value(pFeature.Fields.FindField("ReachCode")) & ""
                    pCandidate.Route = KEY
                End If

                If pFeature.Fields.FindField("ID") > -1 Then 'Create Unique ID for collection
                    KEY = pFeature.Value(pFeature.Fields.FindField("ID")) & ""
                    pCandidate.ID = KEY
                End If

                ' Runs after the ID check, so a class with both ID and Permanent_Identifier ends
                ' with ID set to the Permanent_Identifier value.
                If pFeature.Fields.FindField("Permanent_Identifier") > -1 Then 'Create Unique ID for collection
                    KEY = pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier")) & ""
                    pCandidate.ID = KEY
                End If

                pFC = pFeature.Class
                ' Viewing the class as IDataset gives BrowseName, which drives the flowline,
                ' waterbody and NHD point name tests and the layer lookup for the display field.
                pDS = pFC

                'v6.2 add feature id from source stream so clients can see it on the map
                If pFeature.Fields.FindField("Source_FeatureID") > -1 Then
                    ' This segment appears only in the multi-event, other-line, other-polygon and
                    ' point-event descriptions, not in the flowline, waterbody or NHD point ones.
                    sSourceFID = "  |  SourceFeatureID: " & pFeature.Value(pFeature.Fields.FindField("Source_FeatureID"))
                Else
                    sSourceFID = ""
                End If


                ' Yields either an empty string or a segment like "  |  NAME: value", so it can be
                ' concatenated straight into the descriptions.
                strDisplayFieldValue = GetDisplayFieldValue(pFeature, pDS)

                strComID = ""
                ' COMID is read inside its own Try, so a value that cannot become a string leaves
                ' the segment empty instead of aborting the whole selection.
                Try
                    If pFeature.Fields.FindField("COMID") > -1 Then
                        strComID = pFeature.Value(pFeature.Fields.FindField("COMID"))
                        strComID = "  |  ComID: " & strComID
                    Else
                        strComID = ""
                    End If
                Catch ex As Exception
                    strComID = ""
                End Try

                '''''Depending on the feature geometry type
                If pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPolyline Then
                    'if feature class is Event
                    If IsMultiEvent(pFC) Then
                        ' Polyline candidates are always added at the end of this branch, even
                        ' when a required field is missing and Desc is never built.
                        If pFeature.Fields.FindField("Permanent_Identifier") = -1 _
                         Or pFeature.Fields.FindField("FReachCode") = -1 _
                         Or pFeature.Fields.FindField("FMeasure") = -1 _
                         Or pFeature.Fields.FindField("TReachCode") = -1 _
                         Or pFeature.Fields.FindField("TMeasure") = -1 Then

                        Else
                            ' For example, a two-reach event gives "FC: alias  |  BEG REACHCODE: a
                            ' |  BEG MEAS: 0  |  END REACHCODE: b  |  END MEAS: 100  |  PermID:
                            ' p", with display, ComID and source segments before the reach codes.
                            pCandidate.Desc = "FC: " & pFC.AliasName & strDisplayFieldValue & strComID & sSourceFID _
                            & "  |  BEG REACHCODE: " & pFeature.Value(pFeature.Fields.FindField("FReachCode")) _
                            & "  |  BEG MEAS: " & pFeature.Value(pFeature.Fields.FindField("FMeasure")) _
                            & "  |  END REACHCODE: " & pFeature.Value(pFeature.Fields.FindField("TReachCode")) _
                            & "  |  END MEAS: " & pFeature.Value(pFeature.Fields.FindField("TMeasure")) _
                            & "  |  PermID: " & pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier"))
                        End If
                    ElseIf UCase(Right(pDS.BrowseName, 8)) = "FLOWLINE" Then
                        ' Reached when the last eight characters of BrowseName, uppercased, are
                        ' FLOWLINE; for example "NHDFlowline" gives "FLOWLINE". The description
                        ' shows the OID instead of the display field or source feature ID.
                        If pFeature.Fields.FindField("ReachCode") = -1 _
                         Or pFeature.Fields.FindField("FType") = -1 _
                         Or pFeature.Fields.FindField("FCode") = -1 Then

                        Else
                            pCandidate.Desc = "FC: " & pFC.AliasName & " | " & pFC.OIDFieldName & ": " & CStr(pFeature.OID) _
                            & "  |  ReachCode: " & pFeature.Value(pFeature.Fields.FindField("ReachCode")) _
                            & strComID _
                            & "  |  FType: " & pFeature.Value(pFeature.Fields.FindField("FType")) _
                            & "  |  FCode: " & pFeature.Value(pFeature.Fields.FindField("FCode"))
                        End If
                    Else
                        ' Any other polyline class is treated as a single-reach line event and
                        ' needs ReachCode, both measures and Permanent_Identifier for a
                        ' description.
                        If pFeature.Fields.FindField("Permanent_Identifier") = -1 _
                        Or pFeature.Fields.FindField("ReachCode") = -1 _
                        Or pFeature.Fields.FindField("TMeasure") = -1 _
                        Or pFeature.Fields.FindField("FMeasure") = -1 Then
                        Else
                            pCandidate.Desc = "FC: " & pFC.AliasName & strDisplayFieldValue _
                            & "  |  REACHCODE: " & pFeature.Value(pFeature.Fields.FindField("ReachCode")) _
                            & strComID & sSourceFID _
                            & "  |  BEG MEAS: " & pFeature.Value(pFeature.Fields.FindField("FMeasure")) _
                            & "  |  END MEAS: " & pFeature.Value(pFeature.Fields.FindField("TMeasure")) _
                            & "  |  PermID: " & pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier"))
                        End If
                    End If
                    pSelEvents.Add(pCandidate)
                ElseIf pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
                    ' Waterbodies are added only when ReachCode, FType and FCode all exist. Other
                    ' polygons are always added, with missing fields shown blank.
                    If UCase(Right(pDS.BrowseName, 9)) = "WATERBODY" Then
                        ' The name test takes the last nine characters, so "NHDWaterbody" matches.
                        If pFeature.Fields.FindField("ReachCode") = -1 _
                        Or pFeature.Fields.FindField("FType") = -1 _
                        Or pFeature.Fields.FindField("FCode") = -1 Then
                        Else
                            pCandidate.Desc = "FC: " & pFC.AliasName & " | " & pFC.OIDFieldName & ": " & CStr(pFeature.OID) _
                            & "  |  ReachCode: " & pFeature.Value(pFeature.Fields.FindField("ReachCode")) _
                            & "  |  FType: " & pFeature.Value(pFeature.Fields.FindField("FType")) _
                            & "  |  FCode: " & pFeature.Value(pFeature.Fields.FindField("FCode"))

                            pSelEvents.Add(pCandidate)
                        End If
                    Else
                        ' The If operator evaluates only the chosen branch, so Value is never
                        ' called with the -1 index of a missing field.
                        pCandidate.Desc = "FC: " & pFC.AliasName & strDisplayFieldValue _
                        & "  |  ReachCode: " & If(pFeature.Fields.FindField("ReachCode") > -1, pFeature.Value(pFeature.Fields.FindField("ReachCode")), "") _
                        & strComID _
                        & sSourceFID _
                        & "  |  PermID: " & If(pFeature.Fields.FindField("Permanent_Identifier") > -1, pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier")), "")

                        pSelEvents.Add(pCandidate)
                    End If
                ElseIf pFeature.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
                    ' Point events need Permanent_Identifier, ReachCode and Measure. Without them,
                    ' only classes whose name ends in POINT and contains NHD (such as "NHDPoint")
                    ' and that have ReachCode, FType and FCode are added; any other point is
                    ' dropped.
                    If pFeature.Fields.FindField("Permanent_Identifier") = -1 _
                     Or pFeature.Fields.FindField("ReachCode") = -1 _
                     Or pFeature.Fields.FindField("Measure") = -1 Then
                        If UCase(Right(pDS.BrowseName, 5)) = "POINT" And InStr(UCase(pDS.BrowseName), "NHD") > 0 Then
                            If pFeature.Fields.FindField("ReachCode") = -1 _
                            Or pFeature.Fields.FindField("FType") = -1 _
                            Or pFeature.Fields.FindField("FCode") = -1 Then

                            Else
                                pCandidate.Desc = "FC: " & pFC.AliasName & " | " & pFC.OIDFieldName & ": " & CStr(pFeature.OID) _
                                & "  |  ReachCode: " & pFeature.Value(pFeature.Fields.FindField("ReachCode")) _
                                & strComID _
                                & "  |  FType: " & pFeature.Value(pFeature.Fields.FindField("FType")) _
                                & "  |  FCode: " & pFeature.Value(pFeature.Fields.FindField("FCode"))

                                pSelEvents.Add(pCandidate)
                            End If
                        End If
                    Else
                        pCandidate.Desc = "FC: " & pFC.AliasName & strDisplayFieldValue _
                        & "  |  REACHCODE: " & pFeature.Value(pFeature.Fields.FindField("ReachCode")) _
                        & strComID _
                        & sSourceFID _
                        & "  |  MEAS: " & pFeature.Value(pFeature.Fields.FindField("Measure")) _
                        & "  |  PermID: " & pFeature.Value(pFeature.Fields.FindField("Permanent_Identifier"))

                        pSelEvents.Add(pCandidate)
                    End If
                End If

                pFeature = pSetEvents.Next
            Loop
            ' The task is chosen by the combo box text. Copy and Merge pass the edit target to the
            ' chooser. The Delete and Create Line or Point branches exit right after choosing, so
            ' the sketch tool is not activated for them.
            If mUCEditTask.cboEditTask.SelectedItem = "Copy Event" Then
                pSelEvents = ChooseCandidates(pSelEvents, "EVENT_COPY", mUCEditTarget.cboEditTarget.SelectedItem)
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Delete Event" Then
                pSelEvents = ChooseCandidates(pSelEvents, "EVENT_DELETE", "")
                Exit Sub
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Create Line Event" Then
                pSelEvents = ChooseCandidates(pSelEvents, "CREATE_LINE", "")
                Exit Sub
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Create Point Event" Then
                pSelEvents = ChooseCandidates(pSelEvents, "CREATE_POINT", "")
                Exit Sub
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Update Point Event" Then
                pCandidate = ChooseCandidate(pSelEvents, "EVENT_UPDATE", "")
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Update Line Event" Then
                pCandidate = ChooseCandidate(pSelEvents, "EVENT_UPDATE", "")
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Merge Events" Then
                ' Counts candidates, not selected features. For example, two selected points where
                ' one lacks the required fields leave a count of 1 and stop here.
                If pSelEvents.Count < 2 Then
                    MsgBox("Must select at least two events to for Merge Task.", MsgBoxStyle.Information, "HEM: Merge Events")
                    Exit Sub
                End If
                pSelEvents = ChooseCandidates(pSelEvents, "EVENT_MERGE", mUCEditTarget.cboEditTarget.SelectedItem)
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Entire Waterbody" Then
                pCandidate = ChooseCandidate(pSelEvents, "EVENT_AREA_ENTIRE", mUCEditTarget.cboEditTarget.SelectedItem)

                ' The chosen waterbody candidate is dropped and the sub exits, so this task never
                ' reaches the sketch tool switch.
                pCandidate = Nothing '3/26/2018
                Exit Sub
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Create Area Event - Partial Waterbody" Then
                pCandidate = ChooseCandidate(pSelEvents, "EVENT_AREA_PARTIAL", mUCEditTarget.cboEditTarget.SelectedItem)
                ' Set right after the choice; if nothing was chosen, pCandidate is Nothing and the
                ' final check exits before the tool switch.
                SelEventComplete = True
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Update Area Event" Then
                ' This task runs in two passes. With ChangeWaterbody False the user picks the area
                ' event. If it has no reach code, or the user answers Yes, the select tool is
                ' reactivated so the next selection supplies the waterbody. That selection then
                ' takes the True branch here.
                If ChangeWaterbody = True Then
                    Dim pWaterbodyCandidate As clsCandidate
                    ' In this pass pCandidate is not reassigned and still holds the last candidate
                    ' built in the loop, so the final Nothing check passes and the sketch tool is
                    ' activated.
                    pWaterbodyCandidate = ChooseCandidate(pSelEvents, "EVENT_AREA_PARTIAL", mUCEditTarget.cboEditTarget.SelectedItem)
                    'There are Candidates, pick one
                    If pWaterbodyCandidate Is Nothing Then
                        Exit Sub
                    Else
                        SelEventComplete = True
                    End If

                Else
                    pCandidate = ChooseCandidate(pSelEvents, "EVENT_UPDATE_AREA", "")
                    'There are Candidates, pick one
                    If pCandidate Is Nothing Then
                        Exit Sub
                    Else
                        ' Keeps the chosen area event's class in shared state for use after the
                        ' waterbody pass.
                        UpdateAreaEventClass = pCandidate.Feature.Class
                    End If
                End If

                If ChangeWaterbody = False Then
                    ' An empty reach code forces the waterbody pass without asking the user.
                    If pCandidate.Route.Trim = "" Then
                        ChangeWaterbody = True
                        SelEventComplete = False

                        MsgBox("No Reachcode is set for this feature. Select waterbody to link with this area event.", MsgBoxStyle.Information, "HEM: Update Area Event")

                        'Activate the Select Event before leaving the sub
                        Dim pCommand As ICommandItem
                        ' Making the select command current lets the next map selection call back
                        ' into this code; exiting skips the end of the sub, which would otherwise
                        ' replace it with the sketch tool.
                        pCommand = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                        Application.CurrentTool = pCommand
                        Exit Sub
                    Else
                        Dim msgresponse As System.Windows.Forms.DialogResult

                        ' Button2 makes No the default, so pressing Enter keeps the current
                        ' waterbody.
                        msgresponse = MessageBox.Show("Change to new Waterbody?", "HEM: Update Area Event", _
                                                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, _
                                                MessageBoxDefaultButton.Button2)

                        ' Cancel clears pCandidate so the final check exits without switching
                        ' tools; Yes starts the waterbody pass; No marks selection complete and
                        ' continues to the sketch tool.
                        Select Case msgresponse
                            Case DialogResult.Cancel
                                SelEventComplete = False
                                pCandidate = Nothing

                            Case DialogResult.Yes
                                'code directly to select event'
                                ChangeWaterbody = True
                                SelEventComplete = False

                                Dim pCommand As ICommandItem
                                pCommand = Application.Document.CommandBars.Find("HEM_Event_Select", False, False)
                                Application.CurrentTool = pCommand
                                Exit Sub

                            Case DialogResult.No
                                SelEventComplete = True
                        End Select
                    End If
                End If
            ElseIf mUCEditTask.cboEditTask.SelectedItem = "Split Event" Then
                pCandidate = ChooseCandidate(pSelEvents, "EVENT_SPLIT", "")
            Else
                ' Split uses its own mode name; any other task text falls back to the general
                ' EVENT chooser.
                pCandidate = ChooseCandidate(pSelEvents, "EVENT", "")
            End If

            ''''' Return to Main Sub with selected Feature
            If pCandidate Is Nothing Then
                ' Nothing means no candidate was chosen, so the current tool stays active.
                Exit Sub
            Else
                pCandidate = Nothing
            End If


        Catch ex As COMException
            ' Caught errors are reported and execution falls through to the tool switch below,
            ' unlike the early Exit Sub paths.
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
        ' Reached only when no Exit Sub was taken; any failure to find or set the command is
        ' ignored.
        Try
            Dim pCommand2 As ICommandItem
            pCommand2 = Application.Document.CommandBars.Find("HEM_Event_Sketch_Tool_10", False, False)
            Application.CurrentTool = pCommand2
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Finds the map layer whose name matches the dataset's BrowseName and returns its display
    ''' field as "  |  FIELDNAME: value". It returns an empty string when there is no such layer,
    ''' the display field is blank, the field is one SelEvents already prints itself, the value is
    ''' null, or any exception occurs. For example, display field "Name" with value "X" gives "  |
    ''' NAME: X".
    ''' </summary>
    Private Function GetDisplayFieldValue(ByVal pFeat As IFeature, ByVal pDS As IDataset) As String
        Try
            Dim pFeatLayer As IFeatureLayer
            Dim sDisplayField As String = ""
            Dim strValue As String = ""
            pFeatLayer = getLayerByName2(pDS.BrowseName)
            If pFeatLayer Is Nothing Then
                GetDisplayFieldValue = ""
                Exit Function
            End If
            sDisplayField = pFeatLayer.DisplayField

            If sDisplayField.Trim = "" Then
                GetDisplayFieldValue = ""
                Exit Function
            ElseIf sDisplayField.ToUpper = "REACHCODE" _
                Or sDisplayField.ToUpper = "MEASURE" _
                Or sDisplayField.ToUpper = "FMEASURE" _
                Or sDisplayField.ToUpper = "TMEASURE" _
                Or sDisplayField.ToUpper = "PERMANENT_IDENTIFIER" _
                Or sDisplayField.ToUpper = "COMID" _
                Or sDisplayField.ToUpper = "FREACHCODE" _
                Or sDisplayField.ToUpper = "TREACHCODE" Then
                ' These fields are left out because SelEvents already writes their values into its
                ' own description segments, so showing them here would repeat them.
                GetDisplayFieldValue = ""
                Exit Function
            Else
                ' Any exception while reading the value, such as one from a field the feature does
                ' not carry, is caught below and gives an empty string.
                If IsDBNull(pFeat.Value(pFeat.Fields.FindField(sDisplayField))) Then
                    GetDisplayFieldValue = ""
                    Exit Function
                Else
                    strValue = CStr(pFeat.Value(pFeat.Fields.FindField(sDisplayField)))
                End If
            End If

            ' The field name is uppercased in the label whatever case the layer stores it in.
            GetDisplayFieldValue = "  |  " & sDisplayField.ToUpper & ": " & strValue
        Catch ex As Exception
            GetDisplayFieldValue = ""
            Exit Function
        End Try

    End Function


End Module
