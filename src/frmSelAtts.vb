' Lets the user choose one of two features by showing each feature's attribute values in its own
' list box. The caller sets Feature1 and Feature2 before the form loads. On load, both lists are
' filled and the first option is preselected. OK copies the chosen feature into SelectedFeat and
' sets m_bOK, while Cancel clears it. Both buttons then hide and dispose the form, so the caller
' reads the result from the object afterwards.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.NetworkAnalysis

Public Class frmSelAtts

#Region "Class wide variables/properties"
    Private m_pFeat1 As IFeature
    Private m_pFeat2 As IFeature
    Private m_pFeat As IFeature
    ''' <summary>
    ''' True only after OK is clicked; the caller checks it to tell a confirmed choice from a
    ''' cancel.
    ''' </summary>
    Public m_bOK As Boolean
#End Region

    Public Property Feature1() As IFeature
        Get
            Return m_pFeat1
        End Get
        Set(ByVal Value As IFeature)
            m_pFeat1 = Value
        End Set
    End Property

    Public Property Feature2() As IFeature
        Get
            Return m_pFeat2
        End Get
        Set(ByVal Value As IFeature)
            m_pFeat2 = Value
        End Set
    End Property

    Public Property SelectedFeat() As IFeature
        Get
            Return m_pFeat
        End Get
        Set(ByVal Value As IFeature)
            m_pFeat = Value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing feature fails inside PopulateAtts, which reports the error itself, so the other
    ''' list and the radio setup still run.
    ''' </summary>
    Private Sub frmSelAtts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            PopulateAtts(Feature1, lstFeat1)
            PopulateAtts(Feature2, lstFeat2)
            radFeat1.Checked = True
            ' Starts unconfirmed, so closing the form any way other than OK reads as a cancel.
            m_bOK = False
        Catch ex1 As COMException
            showErrorMessage(True, ex1, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Hide()
        Dispose()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Try
            ' Any state where radFeat1 is unchecked selects Feature2.
            If radFeat1.Checked Then
                SelectedFeat = Feature1
            Else
                SelectedFeat = Feature2
            End If
            m_bOK = True
            Hide()
            ' SelectedFeat and m_bOK are plain fields, so they stay readable after Dispose.
            Dispose()
        Catch ex1 As COMException
            showErrorMessage(True, ex1, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Private Sub PopulateAtts(ByVal pFeat As IFeature, ByVal pListBox As ListBox)
        Try
            pListBox.Items.Clear()
            ' The first entry is the object ID. If the OID field is named OBJECTID and the OID is
            ' 42, it reads "OBJECTID - 42". The loop lists the OID field again.
            pListBox.Items.Add(pFeat.Class.OIDFieldName & " - " & CStr(pFeat.OID))
            Dim pField As IField
            Dim l As Integer
            For l = 0 To pFeat.Fields.FieldCount - 1
                pField = pFeat.Fields.Field(l)
                ' Null values of any type are shown as "<null>" before the type switch runs.
                If Not IsDBNull(pFeat.Value(l)) Then
                    ' Non-null values of types not listed here add no entry, so the list can be
                    ' shorter than the field count.
                    Select Case pField.Type
                        Case esriFieldType.esriFieldTypeDate
                            ' The value is turned into text with & "" and parsed back by CDate,
                            ' then shown in the system's short date format.
                            pListBox.Items.Add(pField.Name & " - " & FormatDateTime(CDate(pFeat.Value(l) & ""), DateFormat.ShortDate))
                        Case esriFieldType.esriFieldTypeDouble
                            pListBox.Items.Add(pField.Name & " - " & pFeat.Value(l))
                        Case esriFieldType.esriFieldTypeInteger
                            pListBox.Items.Add(pField.Name & " - " & pFeat.Value(l))
                        Case esriFieldType.esriFieldTypeOID
                            pListBox.Items.Add(pField.Name & " - " & pFeat.Value(l))
                        Case esriFieldType.esriFieldTypeSingle
                            pListBox.Items.Add(pField.Name & " - " & pFeat.Value(l))
                        Case esriFieldType.esriFieldTypeString
                            pListBox.Items.Add(pField.Name & " - " & pFeat.Value(l) & "")
                    End Select
                Else
                    pListBox.Items.Add(pField.Name & " - <null>")
                End If
            Next
        Catch ex1 As COMException
            showErrorMessage(True, ex1, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub
End Class
