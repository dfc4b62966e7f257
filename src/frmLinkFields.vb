' Dialog that lets the user pick a key field in a source feature class and a type-compatible field
' in a destination feature class, then reports the choice through properties. FromLinkFC and
' ToLinkFC must be set before the form loads, because Load reads the source fields and the
' selection handler reads both classes. Load fills the source list, and selecting a source field
' refills the destination list through UpdateToFields. The OK, Cancel and Stop Import buttons and
' closing the window each set the flags and hide the form, so the outcome is read from the
' properties afterwards.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

Public Class frmLinkFields
    Inherits System.Windows.Forms.Form

    Private m_pFromFC As IFeatureClass
    Private m_pToFC As IFeatureClass
    Private m_pFromField As String
    Private m_pToField As String
    ''' <summary>
    ''' True means the import runs but IDs are not calculated, going by the Cancel button's tooltip.
    ''' </summary>
    Private m_bCancelled As Boolean
    ''' <summary>
    ''' True means the import should not run at all; it is set by Stop Import and by closing the
    ''' window.
    ''' </summary>
    Private m_bStopImport As Boolean

    Public Property StopImport() As Boolean
        Get
            Return m_bStopImport
        End Get
        Set(ByVal Value As Boolean)
            m_bStopImport = Value
        End Set
    End Property
    ''' <summary>
    ''' Read by Load when the form is first shown, so it must be assigned beforehand.
    ''' </summary>
    Public Property FromLinkFC() As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Get
            Return m_pFromFC
        End Get
        Set(ByVal pfc As ESRI.ArcGIS.Geodatabase.IFeatureClass)
            m_pFromFC = pfc
        End Set
    End Property

    Public Property ToLinkFC() As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Get
            Return m_pToFC
        End Get
        Set(ByVal pfc As ESRI.ArcGIS.Geodatabase.IFeatureClass)
            m_pToFC = pfc
        End Set
    End Property

    ''' <summary>
    ''' Assigned by OK as the trimmed name of the chosen source field, after its length check
    ''' passes.
    ''' </summary>
    Public Property FromLinkField() As String
        Get
            Return m_pFromField
        End Get

        Set(ByVal pField As String)
            m_pFromField = pField
        End Set
    End Property

    Public Property ToLinkField() As String
        Get
            Return m_pToField
        End Get
        Set(ByVal pField As String)
            m_pToField = pField
        End Set
    End Property

    Public Property LinkFieldCancelled() As Boolean
        Get
            Return m_bCancelled
        End Get
        Set(ByVal pBool As Boolean)
            m_bCancelled = pBool
        End Set
    End Property

    Private Sub frmLinkFields_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try
            Dim pField As IField
            Dim i As Integer

            ' Both flags start False on load, so only the button pressed or the window closing
            ' decides them.
            m_bCancelled = False
            m_bStopImport = False

            cmbFromField.Items.Clear()
            cmbFromField.Refresh()
            cmbToField.Items.Clear()
            cmbToField.Refresh()
            ' Only Integer, SmallInteger and String fields are listed, because these are the only
            ' source types for which UpdateToFields offers destinations.
            For i = 0 To m_pFromFC.Fields.FieldCount - 1
                pField = m_pFromFC.Fields.Field(i)
                If (pField.Type = (esriFieldType.esriFieldTypeInteger) Or (pField.Type = (esriFieldType.esriFieldTypeSmallInteger)) Or (pField.Type = (esriFieldType.esriFieldTypeString))) Then
                    cmbFromField.Items.Add(pField.Name)
                End If
            Next
            ' Setting the index raises SelectedIndexChanged, which fills cmbToField. If no source
            ' field qualifies, index 0 is out of range and the general Exception handler reports
            ' the error.
            cmbFromField.SelectedIndex = 0
            tipLinkForm.SetToolTip(cmdCancel, "Run Import but don't calc IDs.")
            tipLinkForm.SetToolTip(cmdOK, "Run Import and calc IDs.")
            tipLinkForm.SetToolTip(cmdStopImport, "Do not run Import.")
            tipLinkForm.SetToolTip(cmbFromField, "Field to Import IDs from.")
            tipLinkForm.SetToolTip(cmbToField, "Field to Import IDs into.")

        Catch excep As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, excep, "COM Error.")
        Catch excep As Exception
            Call showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the destination list each time the source selection changes, so entries from a
    ''' previously chosen type never remain.
    ''' </summary>
    Private Sub UpdateToFields(ByVal pFromField As ESRI.ArcGIS.Geodatabase.IField)
        Dim pField As IField
        Dim i As Integer

        Try
            cmbToField.Items.Clear()

            For i = 0 To m_pToFC.Fields.FieldCount - 1
                pField = m_pToFC.Fields.Field(i)
                ' Integer matches only Integer, SmallInteger matches SmallInteger or Integer,
                ' and String matches only String. Any other source type leaves the list empty.
                Select Case pFromField.Type
                    Case esriFieldType.esriFieldTypeInteger
                        If (pField.Type = (esriFieldType.esriFieldTypeInteger)) Then
                            cmbToField.Items.Add(pField.Name)
                        End If
                    Case esriFieldType.esriFieldTypeSmallInteger
                        If (pField.Type = (esriFieldType.esriFieldTypeSmallInteger) Or (pField.Type = (esriFieldType.esriFieldTypeInteger))) Then
                            cmbToField.Items.Add(pField.Name)
                        End If
                    Case esriFieldType.esriFieldTypeString
                        If (pField.Type = (esriFieldType.esriFieldTypeString)) Then
                            cmbToField.Items.Add(pField.Name)
                        End If
                End Select
            Next
            ' With no compatible destination the list stays unselected, and OK then refuses with
            ' the 'To Field' message.
            If (cmbToField.Items.Count > 0) Then
                cmbToField.SelectedIndex = 0
            End If

        Catch excep As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, excep, "COM Error.")
        Catch excep As Exception
            Call showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            Dim iFromLen As Long
            Dim iToLen As Long

            ' With Option Strict Off the list item is compared to "" as a string. Both guards exit
            ' early and leave the form open for another try.
            If (cmbFromField.SelectedIndex = -1 OrElse cmbFromField.Items.Item(cmbFromField.SelectedIndex) = "") Then
                MsgBox("No 'From Field' selected. Please select 'From Field'.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "HEM: Import Events")
                Exit Sub
            End If
            If (cmbToField.SelectedIndex = -1 OrElse cmbToField.Items.Item(cmbToField.SelectedIndex) = "") Then
                MsgBox("No 'To Field' selected. Please select 'To Field'.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "HEM: Import Events")
                Exit Sub
            End If

            FromLinkField = Trim(cmbFromField.Items.Item(cmbFromField.SelectedIndex))
            ToLinkField = Trim(cmbToField.Items.Item(cmbToField.SelectedIndex))

            ' Only string fields are length-checked. For example, a source of length 50 into a
            ' destination of length 30 is rejected with the message naming (30) and (50). The
            ' numeric pairings allowed by UpdateToFields are not length-checked.
            If (m_pFromFC.Fields.Field(m_pFromFC.Fields.FindField(FromLinkField)).Type = esriFieldType.esriFieldTypeString) Then
                iFromLen = m_pFromFC.Fields.Field(m_pFromFC.Fields.FindField(FromLinkField)).Length
                iToLen = m_pToFC.Fields.Field(m_pToFC.Fields.FindField(ToLinkField)).Length
                If (iFromLen > iToLen) Then
                    MsgBox("Cannot calculate destination field (" & iToLen & ") with shorter length than source field (" & iFromLen & ")", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "HEM: Import Events")
                    Exit Sub
                End If
            End If

            ' Hide rather than Close keeps the form and its properties readable, and avoids the
            ' Closed handler, which would set both flags True.
            LinkFieldCancelled = False
            Me.Hide()

            ' Processes pending window messages so the hidden form is removed from screen before
            ' control returns to whatever follows.
            System.Windows.Forms.Application.DoEvents()

        Catch excep As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, excep, "COM Error.")
        Catch excep As Exception
            Call showErrorMessage(True, excep, "HEM Error")
        Finally

        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' StopImport is left False, so the import still proceeds; only the ID calculation is
        ' skipped.
        LinkFieldCancelled = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Closing the window counts as both stopping the import and cancelling the link choice.
    ''' </summary>
    Private Sub frmLinkFields_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        m_bStopImport = True
        LinkFieldCancelled = True
    End Sub

    Private Sub cmbFromField_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFromField.SelectedIndexChanged
        ' Looks up the IField by the selected name through FindField and passes its type to
        ' UpdateToFields.
        UpdateToFields(m_pFromFC.Fields.Field(m_pFromFC.Fields.FindField(cmbFromField.Items.Item(cmbFromField.SelectedIndex))))
    End Sub

    Private Sub cmdStopImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStopImport.Click
        ' LinkFieldCancelled keeps its load-time False here, so StopImport is the only flag that
        ' marks this choice.
        m_bStopImport = True
        Me.Hide()
    End Sub

    Private Sub fraLinkFields_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fraLinkFields.Enter

    End Sub
End Class
