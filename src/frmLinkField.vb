' Shows a dialog that lists the fields of a feature class whose type matches a requested field
' type, and reports the chosen field's name. The caller must set TargetFC and LinkFieldType before
' the form loads, because Load reads both to fill the combo box. LinkField follows the combo
' selection as it changes. Select hides the form and keeps that value, while Close or the
' title-bar close button clears it, so an empty LinkField after the dialog means no choice.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System

Public Class frmLinkField

    ''' <summary>
    ''' Chosen field name; starts empty from the constructor, and empty is the "nothing chosen or
    ''' cancelled" result.
    ''' </summary>
    Private m_sLinkFld As String
    Private m_pLinkFieldType As ESRI.ArcGIS.Geodatabase.esriFieldType
    Private m_pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

    Public Sub New()
        MyBase.New()
        m_sLinkFld = "" 
        InitializeComponent()

    End Sub

    Public Property TargetFC() As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Get
            TargetFC = m_pFC
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Geodatabase.IFeatureClass)
            m_pFC = Value
        End Set
    End Property

    Public Property LinkFieldType() As ESRI.ArcGIS.Geodatabase.esriFieldType
        Get
            LinkFieldType = m_pLinkFieldType
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Geodatabase.esriFieldType)
            m_pLinkFieldType = Value
        End Set
    End Property

    Public Property LinkField() As String
        Get
            LinkField = m_sLinkFld
        End Get
        Set(ByVal Value As String)
            m_sLinkFld = Value
        End Set
    End Property


    ''' <summary>
    ''' If TargetFC was never set, reading its Fields throws, and the general Exception handler
    ''' reports it instead of the form failing.
    ''' </summary>
    Private Sub frmLinkField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim lPointer As Integer
            Dim lFlds As ESRI.ArcGIS.Geodatabase.IFields
            Dim lFld As ESRI.ArcGIS.Geodatabase.IField

            lFlds = Me.TargetFC.Fields
            For lPointer = 0 To lFlds.FieldCount - 1
                lFld = lFlds.Field(lPointer)
                ' Matching uses exact type equality, so a request for esriFieldTypeInteger lists
                ' Integer fields only, not SmallInteger ones.
                If lFld.Type = Me.LinkFieldType Then
                    Me.cmbLinkField.Items.Add(lFld.Name)
                End If
            Next lPointer
            If Me.cmbLinkField.Items.Count > 0 Then
                ' Setting the index raises SelectedIndexChanged, so LinkField holds the first
                ' match right away. Closing from the title bar skips cmdClose_Click, so
                ' frmLinkField_FormClosing clears that value.
                Me.cmbLinkField.SelectedIndex = 0
            End If


        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' With no matching fields, LinkField keeps its current value, which is empty unless the caller
    ''' assigned one.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click

        Try
            If Me.cmbLinkField.Items.Count > 0 Then
                Me.LinkField = Me.cmbLinkField.Items.Item(Me.cmbLinkField.SelectedIndex).ToString
            End If
            ' Hiding rather than closing keeps the instance alive, so the caller can still read
            ' LinkField afterwards.
            Me.Hide()
        Catch COMExc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMExc, "COM Error.")

        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' LinkField is cleared before Dispose, and its getter only reads a backing field, so the
    ''' caller still reads an empty result afterwards.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.LinkField = ""
        Me.Hide()
        Me.Dispose()


    End Sub

    Private Sub frmLinkField_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Closing a visible form from the title bar counts as Cancel and leaves LinkField empty.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
            Me.LinkField = ""
        End If

    End Sub

    ''' <summary>
    ''' Keeps LinkField in step with every selection, so it already holds the current choice before
    ''' Select is pressed.
    ''' </summary>
    Private Sub cmbLinkField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLinkField.SelectedIndexChanged

        Try
            If Me.cmbLinkField.Items.Count > 0 Then
                Me.LinkField = Me.cmbLinkField.Items.Item(Me.cmbLinkField.SelectedIndex).ToString
            End If
        Catch COMExc As System.Runtime.InteropServices.COMException
            showErrorMessage(True, COMExc, "COM Error.")

        Catch excep As Exception
            showErrorMessage(True, excep, "HEM Error")
        Finally
        End Try


    End Sub

End Class
