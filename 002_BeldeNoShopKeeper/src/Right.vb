' Holds a license for one account and module with an expiry date, and reports on it. IsTampered
' checks Signature against Secret and compares the decrypted Secret with account, module and
' expiry. IsExpired compares Expiry with a given day, and ToString(Today) builds the status text
' from both checks.
Imports System.Xml.Serialization
Imports Security

<Serializable()> _
Public Class Right
    Private m_TaobaoAccount As String
    Private m_Module As MODULE_TYPE
    Private m_Expiry As Date
    Private m_Secret As String
    Private m_Signature As String
    Private m_OneTimeKey As String

    Sub New()
    End Sub

    <XmlElement("TaobaoAccount")> _
    Public Property TaobaoAccount() As String
        Get
            Return m_TaobaoAccount
        End Get
        Set(ByVal value As String)
            m_TaobaoAccount = value
        End Set
    End Property

    <XmlElement("Module")> _
    Public Property [Module]() As MODULE_TYPE
        Get
            Return m_Module
        End Get
        Set(ByVal value As MODULE_TYPE)
            m_Module = value
        End Set
    End Property

    <XmlElement("Expiry")> _
    Public Property Expiry() As Date
        Get
            Return m_Expiry
        End Get
        Set(ByVal value As Date)
            m_Expiry = value
        End Set
    End Property

    Public Property Secret() As String
        Get
            Return m_Secret
        End Get
        Set(ByVal value As String)
            m_Secret = value
        End Set
    End Property

    Public Property Signature() As String
        Get
            Return m_Signature
        End Get
        Set(ByVal value As String)
            m_Signature = value
        End Set
    End Property

    Public Property OneTimeKey() As String
        Get
            Return m_OneTimeKey
        End Get
        Set(ByVal value As String)
            m_OneTimeKey = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True on either failure: Verify rejecting Signature for Secret under the
    ''' BeldeNoPublicKey resource, or the text decrypted with OneTimeKey differing from the expected
    ''' string. That string has no separators, e.g. account shop1 and module AUTO_RATE give
    ''' shop1AUTO_RATE followed by the expiry in the year年month月day日 format.
    ''' </summary>
    Public Function IsTampered() As Boolean
        Dim Rsa As New RsaLib
        Rsa.AllKeyXmlStr = My.Resources.RsaAllKey

        If Rsa.Verify(My.Resources.BeldeNoPublicKey, Secret, Signature) = True Then
            Dim PlainText As String = Rsa.Decrypt(Secret, OneTimeKey)

            If Me.TaobaoAccount + Me.[Module].ToString + Me.Expiry.ToString("yyyy年MM月dd日") <> PlainText Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The right is valid while Expiry equals Today or falls after it; time of day counts, so an
    ''' Expiry at midnight checked against a later time that same day reports expired.
    ''' </summary>
    Public Function IsExpired(ByVal Today As Date) As Boolean
        If Expiry.CompareTo(Today) >= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function ToString(ByVal Today As Date) As String
        Dim Result As String

        If Me.IsTampered Then
            Result = "检测到无效授权"
        Else
            If Me.IsExpired(Today) Then
                Result = String.Format("{0}到期, 已过期", Expiry.ToString("yyyy年MM月dd日"))
            Else
                ' The day count includes the expiry day: 2.5 days apart gives Ceiling(3.5) = 4,
                ' and Expiry equal to Today gives 1. Above 36500 days the text shows permanent use
                ' instead.
                Dim Interval As Integer = Math.Ceiling(Me.Expiry.Subtract(Today).TotalDays + 1)

                If Interval <= 36500 Then
                    Result = String.Format("{0}到期, 剩余：{1}天", Expiry.ToString("yyyy年MM月dd日"), Interval)
                Else
                    Result = "永久使用"
                End If
            End If
        End If

        Return Result
    End Function

    ''' <summary>
    ''' 浅度复制
    ''' </summary>
    Public Function ShallowCopy() As Right
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' 深度复制
    ''' </summary>
    Public Function DeepCopy() As Right
        Dim RightClone As Right = DirectCast(Me.MemberwiseClone, Right)

        Return RightClone
    End Function

    ''' <summary>
    ''' IsTampered uses these member names through ToString, so renaming one makes existing licenses
    ''' for that module fail the comparison.
    ''' </summary>
    Enum MODULE_TYPE
        AUTO_SHELF
        AUTO_SHOWCASE
        AUTO_RATE
        SMS_NOTIFY
        SLOW_MOVING
        SHOP_GUARDIAN
        VISITOR_DETECTOR
        ULTIMATE
    End Enum
End Class
