Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The small commands and dialogs, started where the host starts them: Source Feature ID,
''' Options, About, Convert Points to Flags, and the
''' area validation dialog.
''' </summary>
Public Class SmallCommandTests

    ''' <summary>
    ''' Holds the text of the last message box that CloseMessage closed; the tests compare it with
    ''' the exact wording they expect.
    ''' </summary>
    Private m_sMessage As String = ""

    ''' <summary>Closes the message box shown over a dialog (the answerer finds the dialog first),
    ''' keeping its text in m_sMessage; the dialog stays open.</summary>
    Private Function CloseMessage() As DialogResult
        ' A form counts as the message box when it has a non-public instance field named
        ' msgbox_text and is visible; the first such form ends the search.
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If fld IsNot Nothing AndAlso f.Visible Then
                m_sMessage = CStr(fld.GetValue(f))
                ' Setting DialogResult on a modal form closes it, so only the message box is
                ' answered here.
                f.DialogResult = DialogResult.OK
                Exit For
            End If
        Next
        ' Returning None gives the form the answerer passed in no result, so that dialog stays up
        ' for the next queued answer.
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Writes the text to a file of the given name in a folder from NewTempFolder and returns the
    ''' full path; other tests also take that folder as a scratch directory.
    ''' </summary>
    Private Shared Function TempFile(ByVal sName As String, ByVal sText As String) As String
        Dim sDir As String = NewTempFolder()
        Dim sPath As String = IO.Path.Combine(sDir, sName)
        IO.File.WriteAllText(sPath, sText)
        Return sPath
    End Function

    <Fact>
    Public Sub SourceFeatureID_TextFileIsTheSourceOfTheIDsOffered()
        ' Two IDs on separate lines; the IDs are later offered in file order.
        Dim sIDs As String = TempFile("ids.txt", "NY-101" & vbLf & "NY-102" & vbLf)
        Dim pCmd As New clsCmdSetSrcFeatID
        pCmd.OnCreate(NewArcMap())
        ' Clears the shared flag so the click below starts with entry off and turns it on.
        SrcFeatIdIsSet = False
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               Ctl(Of TextBox)(f, "txtTextFile").Text = sIDs
                               Ctl(Of Button)(f, "cmdOK").PerformClick()
                           End Sub))
            pCmd.OnClick()
        End Using
        ' The text file's folder becomes the workspace path and its file name, with extension, the
        ' input name.
        Assert.True(CalcSrcFeatID)
        Assert.True(SrcFeatIdIsSet)
        Assert.True(pCmd.Checked)
        Assert.Equal("TEXT", SrcFeatIDInputType)
        Assert.Equal(IO.Path.GetDirectoryName(sIDs), SrcFeatIDWSPath)
        Assert.Equal("ids.txt", SrcFeatIDInputName)

        ' The dialog shown for each new event offers the file's IDs; the one picked is kept.
        Dim sOffered As String = ""
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               Dim cbo As ComboBox = Ctl(Of ComboBox)(f, "cboSrcID")
                               For Each o As Object In cbo.Items
                                   sOffered &= CStr(o) & ";"
                               Next
                               ' Index 1 is the second line of the file, NY-102, which becomes the
                               ' shared SrcFeatID.
                               cbo.SelectedIndex = 1
                               Ctl(Of Button)(f, "cmdOK").PerformClick()
                           End Sub))
            ' The ID dialog is shown on its own, without the command; it reads the source the
            ' click above configured.
            Using frm As New frmSrcFeatID
                frm.ShowDialog()
            End Using
        End Using
        Assert.Equal("NY-101;NY-102;", sOffered)
        Assert.Equal("NY-102", SrcFeatID)

        ' A second click turns entry off again.
        Using d As New DialogAnswerer()
            ' With entry already on, the same command turns it off; no answer is queued for this
            ' click.
            pCmd.OnClick()
        End Using
        Assert.False(CalcSrcFeatID)
        Assert.False(SrcFeatIdIsSet)
    End Sub

    <Fact>
    Public Sub SourceFeatureID_DBFFieldIsTheSourceOfTheIDsOffered()
        ' A folder of dBASE tables holding stations.dbf with the field SITE_ID.
        Dim sParent As String = IO.Path.GetDirectoryName(TempFile("x", ""))
        ' A shapefile workspace factory creates the folder workspace ids, and a table created in
        ' it is stored as a dBASE file, stations.dbf, the path the dialog is given below.
        Dim pFact As IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        pFact.Create(sParent, "ids", Nothing, 0)
        Dim sFolder As String = IO.Path.Combine(sParent, "ids")
        Dim pFields As IFieldsEdit = New Fields
        ' OBJECTID is the OID field and SITE_ID a string field; the dialog's field combo lists
        ' them in this order.
        For Each s As String In New String() {"OBJECTID", "SITE_ID"}
            Dim pField As IFieldEdit = New Field
            pField.Name = s
            pField.Type = If(s = "OBJECTID", esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeString)
            pFields.AddField(pField)
        Next
        Dim pTable As ITable = CType(pFact.OpenFromFile(sFolder, 0), IFeatureWorkspace).CreateTable("stations", pFields, Nothing, Nothing, "")
        ' Two rows; the IDs offered later come from SITE_ID in row order.
        For Each s As String In New String() {"S-7", "S-9"}
            Dim pRow As IRow = pTable.CreateRow()
            pRow.Value(pTable.FindField("SITE_ID")) = s
            pRow.Store()
        Next

        Dim pCmd As New clsCmdSetSrcFeatID
        pCmd.OnCreate(NewArcMap())
        SrcFeatIdIsSet = False
        Dim sFieldsShown As String = ""
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               Dim tab As TabControl = Ctl(Of TabControl)(f, "tabSource")
                               ' Tab index 1 is the dBASE page; the field combo is read after the
                               ' path is set, and the assertion below shows it then lists both
                               ' fields.
                               tab.SelectedIndex = 1
                               Ctl(Of TextBox)(f, "txtDBFFile").Text = IO.Path.Combine(sFolder, "stations.dbf")
                               Dim cbo As ComboBox = Ctl(Of ComboBox)(f, "cboDBFField")
                               For Each o As Object In cbo.Items
                                   sFieldsShown &= CStr(o) & ";"
                               Next
                               cbo.SelectedItem = "SITE_ID"
                               Ctl(Of Button)(f, "cmdOK").PerformClick()
                           End Sub))
            pCmd.OnClick()
        End Using
        Assert.Equal("OBJECTID;SITE_ID;", sFieldsShown)
        Assert.True(CalcSrcFeatID)
        Assert.Equal("DBF", SrcFeatIDInputType)
        ' The input name is the table name, without the .dbf extension.
        Assert.Equal("stations", SrcFeatIDInputName)
        Assert.Equal("SITE_ID", SrcFeatIDFieldName)

        Dim sOffered As String = ""
        Using d As New DialogAnswerer()
            ' A plain function answer, not wrapped in Later: it reads the offered IDs and cancels,
            ' so no ID is picked.
            d.Answer(Function(f)
                         For Each o As Object In Ctl(Of ComboBox)(f, "cboSrcID").Items
                             sOffered &= CStr(o) & ";"
                         Next
                         Return DialogResult.Cancel
                     End Function)
            Using frm As New frmSrcFeatID
                frm.ShowDialog()
            End Using
        End Using
        Assert.Equal("S-7;S-9;", sOffered)
        ' Shared flags are cleared so later tests start with entry off.
        CalcSrcFeatID = False
        SrcFeatIdIsSet = False
    End Sub

    ''' <summary>Use Previous in the Source_FeatureID dialog before any ID is set, in a program
    ''' just started: a new application domain, with the add-in's shared values as they start.</summary>
    <Fact>
    Public Sub SourceFeatureID_UsePreviousBeforeAnyIsSetSaysNoneIsSet()
        ' The new domain reuses this domain's setup but starts the add-in's shared fields from
        ' scratch, so no ID set by another test is visible.
        Dim pDomain As AppDomain = AppDomain.CreateDomain("Started", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            ' UsePrevious runs inside the new domain; its result comes back through the domain's
            ' data slot, since objects there are not shared with this one.
            pDomain.DoCallBack(AddressOf UsePrevious)
            Assert.Equal("No Source_FeatureID currently set.", pDomain.GetData("Message"))
        Finally
            ' Unloading in Finally removes the domain even when the assertion fails.
            AppDomain.Unload(pDomain)
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so the delegate handed to DoCallBack carries no instance. Three answers in order:
    ''' press Use Previous, close the message it raises over the dialog while keeping its text, then
    ''' cancel the dialog.
    ''' </summary>
    Private Shared Sub UsePrevious()
        ' A fresh instance in this domain gives CloseMessage a field to store the text in.
        Dim t As New SmallCommandTests
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f) Ctl(Of Button)(f, "cmdPrevious").PerformClick()))
            d.Answer(Function(f) t.CloseMessage())  ' the message over the dialog
            d.Answer(DialogResult.Cancel)           ' the dialog, still open
            Using frm As New frmSrcFeatID
                frm.ShowDialog()
            End Using
        End Using
        AppDomain.CurrentDomain.SetData("Message", t.m_sMessage)
    End Sub

    <Fact>
    Public Sub SourceFeatureID_EmptyFileIsRefusedAndCancelLeavesEntryOff()
        ' Only a blank line and a line of spaces, so the file holds no IDs and is refused.
        Dim sEmpty As String = TempFile("empty.txt", vbLf & "  " & vbLf)
        Dim pCmd As New clsCmdSetSrcFeatID
        pCmd.OnCreate(NewArcMap())
        SrcFeatIdIsSet = False
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               Ctl(Of TextBox)(f, "txtTextFile").Text = sEmpty
                               Ctl(Of Button)(f, "cmdOK").PerformClick()
                           End Sub))
            d.Answer(Function(f) CloseMessage())    ' the message over the dialog
            d.Answer(DialogResult.Cancel)           ' the dialog, still open
            pCmd.OnClick()
            ' Three dialogs: the ID dialog, the refusal message, then the same dialog again after
            ' the message closes.
            Assert.Equal(3, d.Seen.Count)
        End Using
        Assert.Equal("The file holds no Source_FeatureIDs: " & sEmpty, m_sMessage)
        Assert.False(CalcSrcFeatID)
        Assert.False(SrcFeatIdIsSet)
        ' Cancelling after the refusal leaves entry off and the command unchecked.
        Assert.False(pCmd.Checked)
    End Sub

    ''' <summary>The add-in finds its default HEMConfig.xml beside DORDEZO.dll; xunit runs a
    ''' shadow copy of the dll, without that file, so it is put beside the copy.</summary>
    Private Shared Sub DefaultConfigBesideAddIn()
        ' CodeBase points at the dll as built and Location at the copy xunit loads; the copy is
        ' made only when missing, because File.Copy without overwrite throws if the target exists.
        Dim pAsm As Reflection.Assembly = GetType(clsOptionsTab).Assembly
        Dim sBuilt As String = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(pAsm.CodeBase).LocalPath), "HEMConfig.xml")
        Dim sRun As String = IO.Path.Combine(IO.Path.GetDirectoryName(pAsm.Location), "HEMConfig.xml")
        If Not IO.File.Exists(sRun) Then IO.File.Copy(sBuilt, sRun)
    End Sub

    <Fact>
    Public Sub Options_ShowsAndSavesTheConfigSettings()
        DefaultConfigBesideAddIn()
        ' XDG_CONFIG_HOME is pointed at a scratch folder, and the saved user copy is expected
        ' under it in HEM, so no real settings are touched; Finally restores the old value.
        Dim sOldHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim sHome As String = IO.Path.GetDirectoryName(TempFile("x", ""))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sHome)
        Try
            Dim pCmd As New clsOptionsTab
            Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap()
            pCmd.OnCreate(pApp)
            Dim bShownValidate As Boolean, sShownOpt As String = ""
            Using d As New DialogAnswerer(DialogResult.Cancel), pHost As ArcMapHost.MainForm = HostWindow(pApp, NewWorkspace())
                ' Records the defaults Options shows, changes both settings, then opens Default
                ' Contact Information from the Metadata tab.
                d.Answer(Later(Sub(f)
                                   Dim chk As CheckBox = Ctl(Of CheckBox)(f, "chkAreaEventsValidate")
                                   bShownValidate = chk.Checked
                                   sShownOpt = CStr(Ctl(Of ComboBox)(f, "cboCandidateOpt").SelectedItem)
                                   chk.Checked = False
                                   Ctl(Of ComboBox)(f, "cboCandidateOpt").SelectedItem = "NEAREST"
                                   Ctl(Of TabControl)(f, "tabOptions").SelectedTab = Ctl(Of TabPage)(f, "tabMetadata")
                                   Ctl(Of Button)(f, "cmdDefContInfo").PerformClick()
                               End Sub))
                ' Default Contact Information over Options: Save as Default hides it.
                d.Answer(Function(f)
                             ' The contact form is found among the open forms by type rather than
                             ' taken from f; returning None leaves f unanswered.
                             Dim frmCont As frmMetaDefContInfo = OpenForm(Of frmMetaDefContInfo)()
                             Ctl(Of TextBox)(frmCont, "txtCity").Text = "Albany"
                             Ctl(Of Button)(frmCont, "cmdSaveDef").PerformClick()
                             Return DialogResult.None
                         End Function)
                ' Options' OK, once the host has brought Options back.
                d.Answer(Function(f)
                             ' Pumps messages for up to five seconds until Options is enabled
                             ' again after the contact form closes, then presses OK either way.
                             Dim tEnd As Date = Now.AddSeconds(5)
                             Do Until f.Enabled OrElse Now > tEnd
                                 System.Windows.Forms.Application.DoEvents()
                             Loop
                             Ctl(Of Button)(f, "cmdOK").PerformClick()
                             Return DialogResult.None
                         End Function)
                pCmd.OnClick()
                pHost.Close()
                ' One answer each for Options, the contact form and Options again.
                Assert.Equal(3, d.Seen.Count)
            End Using
            ' Shown: the defaults; saved: the user's copy of HEMConfig.xml and the module settings.
            Assert.True(bShownValidate)
            Assert.Equal("EXPLICIT", sShownOpt)
            ' Backslashes in HEMConfigFile are turned into forward slashes before it is compared
            ' with the Path.Combine result.
            Assert.Equal(IO.Path.Combine(sHome, "HEM", "HEMConfig.xml"), HEMConfigFile.Replace("\", "/"))
            ' Saved values are read back from the config file as strings, so the unchecked box
            ' reads "False".
            Assert.Equal("False", GetHEMConfigByKey(HEMConfig.AreaEventsValidate))
            Assert.Equal("Albany", GetHEMConfigByKey(HEMConfig.ContInfoCity))
            Assert.Equal("NEAREST", GetHEMConfigByKey(HEMConfig.RouteLocationCandidateOpt))
            ' OK also updates the module's settings, not only the file.
            Assert.False(ValidateAreaEvents)
            Assert.Equal("NEAREST", RouteLocationCandidateOpt)
            ' A setting left without a value is reported when the settings are read again.
            SetHEMConfigByKey(HEMConfig.MetadataAutoStart, "")
            Using d As New DialogAnswerer()
                ReadConfigProperties()
                Assert.StartsWith("Error Reading HEM Configuration: ", d.Seen.Single())
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldHome)
            ' Puts back the two settings OK changed, so later tests see validation on and
            ' EXPLICIT.
            ValidateAreaEvents = True
            RouteLocationCandidateOpt = "EXPLICIT"
        End Try
    End Sub

    Private Shared Sub AddFeature(ByVal fc As IFeatureClass, ByVal pShape As IGeometry)
        Dim f As IFeature = fc.CreateFeature()
        f.Shape = pShape
        f.Store()
    End Sub

    <Fact>
    Public Sub ConvertPointsToFlags_FlagsThePointsOnTheNetworkAndCountsTheOthers()
        ' Two flowlines along y = 0 (x 0-100, 100-200, measured 100 to 0); points at (130, 3) and,
        ' off the network, (150, 80).
        Dim ws As IWorkspace = NewWorkspace()
        ' The helper Line builds each flowline; its arguments are used as given.
        Dim pLines As IFeatureClass = NewClass(ws, "NHDFlowline", esriGeometryType.esriGeometryPolyline, "ReachCode")
        For i As Integer = 0 To 1
            AddFeature(pLines, Line(i * 100, 0, 100, i * 100 + 100, 0, 0))
        Next
        Dim pPoints As IFeatureClass = NewClass(ws, "Gauges", esriGeometryType.esriGeometryPoint)
        AddFeature(pPoints, Pt(130, 3))
        AddFeature(pPoints, Pt(150, 80))
        Dim pApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap(ws)
        ' The utility network analysis extension is created on this map; its flag interface is
        ' read below to count what the command made.
        Dim pUNA As New ESRI.ArcGIS.EditorExt.UtilityNetworkAnalysisExt(pApp)
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.MxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.MxDocument)
        ' The selected layer is the point layer the command converts.
        pDoc.SelectedLayer = LayerNamed(pApp, "Gauges")
        Dim pCmd As New clsConvPtToFlag
        pCmd.OnCreate(pApp)
        Dim pFlags As ESRI.ArcGIS.EditorExt.INetworkAnalysisExtFlags = pUNA

        ' Cancel makes nothing.
        Using d As New DialogAnswerer(DialogResult.Cancel)
            pCmd.OnClick()
            ' Cancel leaves one dialog seen and no flags.
            Assert.Single(d.Seen)
        End Using
        Assert.Equal(0, pFlags.EdgeFlagCount)

        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               ' The flag option, not barrier, is chosen before OK.
                               Ctl(Of RadioButton)(f, "optFlag").Checked = True
                               Ctl(Of Button)(f, "cmdOK").PerformClick()
                           End Sub))
            pCmd.OnClick()
            ' The second dialog reports that one of the two points, the one off the network, could
            ' not be used.
            Assert.Equal("HEM: Convert Points to Flag/Barrier: Could not create network flag or barrier from 1 of the points.", d.Seen(1))
        End Using
        ' (130, 3) is 30 along the second edge.
        Assert.Equal(1, pFlags.EdgeFlagCount)
        ' The point lies 30 units along the second edge, which is 100 long: 30 / 100 = 0.3,
        ' compared to six decimal places.
        Assert.Equal(0.3, pFlags.EdgeFlag(0).Percentage, 6)
        Assert.Equal(pLines.FeatureClassID, pFlags.EdgeFlag(0).FeatureClassID)
        Assert.Equal(130, CType(pFlags.EdgeFlag(0).Geometry, IPoint).X, 6)
    End Sub

    ''' <summary>
    ''' Corners go (x0,y0), (x0,y1), (x1,y1), (x1,y0); Simplify then makes the ring topologically
    ''' correct, closing it.
    ''' </summary>
    Private Shared Function Square(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As IPolygon
        Dim pPoly As New Polygon
        For Each xy As Double() In New Double()() {New Double() {x0, y0}, New Double() {x0, y1}, New Double() {x1, y1}, New Double() {x1, y0}}
            CType(pPoly, IPointCollection).AddPoint(Pt(xy(0), xy(1)))
        Next
        CType(pPoly, ITopologicalOperator).Simplify()
        Return pPoly
    End Function

    <Fact>
    Public Sub ValidateAreaEvent_AnEventPartlyOutsideItsWaterbodyIsKeptOnlyWhenAccepted()
        ' The waterbody is 0-10 x 0-10; the event 5-15 x 0-10 lies half outside it.
        Dim ws As IWorkspace = NewWorkspace()
        Dim pWBs As IFeatureClass = NewClass(ws, "NHDWaterbody", esriGeometryType.esriGeometryPolygon, "ReachCode")
        Dim pEvents As IFeatureClass = NewClass(ws, "HEMAreaEvents", esriGeometryType.esriGeometryPolygon, "ReachCode")
        ' The shared application is set to a map over this workspace before validating.
        GetHEMApp = NewArcMap(ws)
        Dim pWB As IFeature = pWBs.CreateFeature()
        pWB.Shape = Square(0, 0, 10, 10)
        pWB.Store()
        Dim pEvt As IFeature = pEvents.CreateFeature()
        pEvt.Shape = Square(5, 0, 15, 10)
        pEvt.Store()

        Dim sShown As String = ""
        Using d As New DialogAnswerer()
            d.Answer(Later(Sub(f)
                               sShown = Ctl(Of Label)(f, "lblValidate").Text
                               Ctl(Of Button)(f, "cmdAccept").PerformClick()
                           End Sub))
            d.Answer(DialogResult.Cancel)
            ' With False the dialog is shown and Accept keeps the event, returning True; with True
            ' the queued Cancel answers the dialog and the call returns False.
            Assert.True(ValidateAreaEvent(pEvt, pWB, False))
            Assert.False(ValidateAreaEvent(pEvt, pWB, True))
            Assert.Equal(New String() {"HEM: Validate Area Event: ", "HEM: Validate Area Event: "}, d.Seen.ToArray())
        End Using
        ' The event covers 10 by 10 = 100; its part from x 10 to 15 is 5 by 10 = 50 outside the
        ' waterbody, which is 50 / 100 = 50%.
        Assert.Equal("The new area event (OBJECTID " & pEvt.OID & ") is not within its waterbody (OBJECTID " & pWB.OID & ")." & vbCrLf & vbCrLf &
                     "Event area: 100" & vbCrLf & "Outside the waterbody: 50 (50%)" & vbCrLf & vbCrLf & "Keep the event?", sShown)
    End Sub

    <Fact>
    Public Sub About_ShowsTheVersionInArcCatalogToo()
        ' The host's main window owns the modeless form.
        Dim pMain As New Form
        Dim pApp As New ESRI.ArcGIS.ArcCatalog.Application
        ' The catalog application's main window is a plain form whose handle stands for the host
        ' window.
        pApp.MainWindowHandle = pMain.Handle.ToInt32()
        Dim pCmd As New clsAboutHEM
        pCmd.OnCreate(pApp)
        pCmd.OnClick()
        Dim frm As frmAboutHEM = Nothing
        ' The form is modeless, so OnClick returns while it stays open and it is found among the
        ' open forms.
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            If TypeOf f Is frmAboutHEM Then frm = CType(f, frmAboutHEM)
        Next
        Assert.NotNull(frm)
        Try
            Dim v As Version = GetType(clsAboutHEM).Assembly.GetName().Version
            ' The label shows major, minor and build only, with no revision.
            Assert.Equal(v.Major & "." & v.Minor & "." & v.Build, Ctl(Of Label)(frm, "lblVersion").Text)
        Finally
            ' Closing the form and disposing the main window in Finally leaves no form open for
            ' later tests.
            frm.Close()
            pMain.Dispose()
        End Try
    End Sub

End Class
