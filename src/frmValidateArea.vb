Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Shown by ValidateAreaEvent when a new area event does not lie within its waterbody; the
''' dialog decides whether the event is accepted.
''' </summary>
Public Class frmValidateArea
    Inherits System.Windows.Forms.Form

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

End Class
