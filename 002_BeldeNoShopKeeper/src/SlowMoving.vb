''' <summary>
''' Holds the slow-moving module's settings: a pause flag, a check interval in seconds (default
''' 86400, one day) and whether auto shelf is merged into it (default True).
''' </summary>
<Serializable()> _
Public Class SlowMoving
    Private m_Paused As Boolean
    Private m_CheckInterval As Integer
    Private m_AutoShelfIntegrated As Boolean

    Public Sub New()
        CheckInterval = 86400
        AutoShelfIntegrated = True
        Paused = False
    End Sub

    Public Property Paused() As Boolean
        Get
            Return Me.m_Paused
        End Get
        Set(ByVal value As Boolean)
            Me.m_Paused = value
        End Set
    End Property

    ''' <summary>
    ''' 检测频率，秒
    ''' </summary>
    Public Property CheckInterval() As Integer
        Get
            Return Me.m_CheckInterval
        End Get
        Set(ByVal value As Integer)
            Me.m_CheckInterval = value
        End Set
    End Property

    ''' <summary>
    ''' 自动上架是否整合到滞销品助手
    ''' </summary>
    Public Property AutoShelfIntegrated() As Boolean
        Get
            Return m_AutoShelfIntegrated
        End Get
        Set(ByVal value As Boolean)
            m_AutoShelfIntegrated = value
        End Set
    End Property

    Public Function ShallowCopy() As SlowMoving
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' MemberwiseClone is enough here because every field is a Boolean or an Integer; a
    ''' reference-typed field would be shared unless it is copied explicitly here.
    ''' </summary>
    Public Function DeepCopy() As SlowMoving
        Dim CopySlowMoving As SlowMoving = Me.MemberwiseClone
        Return CopySlowMoving
    End Function
End Class
