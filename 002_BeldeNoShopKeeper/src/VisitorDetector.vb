''' <summary>
''' Holds serializable settings for visitor detection and greeting as plain properties, with no
''' validation or logic of its own. The constructor sets the defaults: not paused, a CheckInterval
''' of 60, greeting on with a default message, SevenDaysCount of 2, SameDayOnce and sound on, and a
''' KeepDays of 180. Units and meanings are left to the code that reads these values. Unlike
''' SmsNotify, it has no copy methods. SevenDaysCount is backed by m_7DaysCount, because a VB
''' property name cannot start with a digit.
''' </summary>
<Serializable()> Public Class VisitorDetector
  Private m_Paused As Boolean
  Private m_CheckInterval As Integer
  Private m_AutoGreet As Boolean
  Private m_7DaysCount As Integer
  Private m_SameDayOnce As Boolean
  Private m_GreetMessage As String
  Private m_SoundEnabled As Boolean
  Private m_KeepDays As Integer

  Public Sub New()
    Me.CheckInterval = 60
    Me.Paused = False
    Me.AutoGreet = True
    Me.SevenDaysCount = 2
    Me.SameDayOnce = True
    Me.GreetMessage = "欢迎光临本小店！"
    Me.SoundEnabled = True
    Me.KeepDays = 180
  End Sub

  Public Property Paused() As Boolean
    Get
      Return Me.m_Paused
    End Get
    Set(ByVal Value As Boolean)
      Me.m_Paused = Value
    End Set
  End Property
  Public Property CheckInterval() As Integer
    Get
      Return Me.m_CheckInterval
    End Get
    Set(ByVal Value As Integer)
      Me.m_CheckInterval = Value
    End Set
  End Property
  Public Property AutoGreet() As Boolean
    Get
      Return Me.m_AutoGreet
    End Get
    Set(ByVal Value As Boolean)
      Me.m_AutoGreet = Value
    End Set
  End Property
  Public Property SevenDaysCount() As Integer
    Get
      Return Me.m_7DaysCount
    End Get
    Set(ByVal Value As Integer)
      Me.m_7DaysCount = Value
    End Set
  End Property
  Public Property SameDayOnce() As Boolean
    Get
      Return Me.m_SameDayOnce
    End Get
    Set(ByVal Value As Boolean)
      Me.m_SameDayOnce = Value
    End Set
  End Property
  Public Property GreetMessage() As String
    Get
      Return Me.m_GreetMessage
    End Get
    Set(ByVal Value As String)
      Me.m_GreetMessage = Value
    End Set
  End Property
  Public Property SoundEnabled() As Boolean
    Get
      Return Me.m_SoundEnabled
    End Get
    Set(ByVal Value As Boolean)
      Me.m_SoundEnabled = Value
    End Set
  End Property
  Public Property KeepDays() As Integer
    Get
      Return Me.m_KeepDays
    End Get
    Set(ByVal Value As Integer)
      Me.m_KeepDays = Value
    End Set
  End Property

End Class
