Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Shown by ValidateAreaEvent when a new area event does not lie within its waterbody; the
''' dialog decides whether the event is accepted.
''' </summary>
Public Class frmValidateArea

    Private m_pNewFeat As IFeature
    Private m_pWBFeat As IFeature
    Private m_bInputAuto As Boolean = False
    Private m_bSuccessfulValidation As Boolean = False

    ''' <summary>The new area event.</summary>
    Public Property NewFeat() As IFeature
        Get
            Return m_pNewFeat
        End Get
        Set(ByVal value As IFeature)
            m_pNewFeat = value
        End Set
    End Property

    ''' <summary>The waterbody the event should lie within.</summary>
    Public Property WBFeat() As IFeature
        Get
            Return m_pWBFeat
        End Get
        Set(ByVal value As IFeature)
            m_pWBFeat = value
        End Set
    End Property

    ''' <summary>True when the event comes from Import Areas rather than the sketch tool.</summary>
    Public Property InputAuto() As Boolean
        Get
            Return m_bInputAuto
        End Get
        Set(ByVal value As Boolean)
            m_bInputAuto = value
        End Set
    End Property

    ''' <summary>True when the event was accepted.</summary>
    Public Property SuccessfulValidation() As Boolean
        Get
            Return m_bSuccessfulValidation
        End Get
        Set(ByVal value As Boolean)
            m_bSuccessfulValidation = value
        End Set
    End Property

    ''' <summary>
    ''' Shows how much of the new event lies outside its waterbody, so the user can keep it
    ''' (Accept) or have it removed (Reject, Escape or the close box).
    ''' </summary>
    Private Sub frmValidateArea_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_bSuccessfulValidation = False
            Dim sSource As String
            If m_bInputAuto Then
                sSource = "The imported area event"
            Else
                sSource = "The new area event"
            End If
            Dim sMsg As String = sSource & " (" & m_pNewFeat.Class.OIDFieldName & " " & CStr(m_pNewFeat.OID) & _
                ") is not within its waterbody (" & m_pWBFeat.Class.OIDFieldName & " " & CStr(m_pWBFeat.OID) & ")."
            Dim pEvtArea As IArea = m_pNewFeat.ShapeCopy
            Dim pTopo As ITopologicalOperator = m_pNewFeat.ShapeCopy
            Dim pInside As IArea = pTopo.Intersect(m_pWBFeat.ShapeCopy, esriGeometryDimension.esriGeometry2Dimension)
            If pEvtArea.Area > 0 Then
                Dim dOutside As Double = pEvtArea.Area - pInside.Area
                sMsg = sMsg & vbCrLf & vbCrLf & "Event area: " & Format(pEvtArea.Area, "0.###") & vbCrLf & _
                    "Outside the waterbody: " & Format(dOutside, "0.###") & " (" & _
                    Format(100 * dOutside / pEvtArea.Area, "0.#") & "%)"
            End If
            lblValidate.Text = sMsg & vbCrLf & vbCrLf & "Keep the event?"
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        m_bSuccessfulValidation = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdReject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReject.Click
        m_bSuccessfulValidation = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
