' Base for the pipe message classes here. Each new message is stamped with the local time and,
' optionally, the user nick. Serialize turns the message into XML bytes using its runtime type, so
' subclass properties are included, and Deserialize turns bytes back into a message of a type the
' caller names.
Imports System.IO
Imports System.Xml.Serialization

<Serializable()> _
Public MustInherit Class PipeMessageBase
    Private m_UserNick As String
    Private m_Time As Date

    Public Sub New()
        m_Time = Now
    End Sub

    Public Sub New(ByVal UserNick As String)
        Me.New()
        m_UserNick = UserNick
    End Sub

    Public Property UserNick() As String
        Get
            Return m_UserNick
        End Get
        Set(ByVal value As String)
            m_UserNick = value
        End Set
    End Property

    Public Property Time() As Date
        Get
            Return m_Time
        End Get
        Set(ByVal value As Date)
            m_Time = value
        End Set
    End Property

    Public Function Serialize() As Byte()
        ' The serializer is built from the instance's own type, so a ShelfMessage is written with
        ' its own root element and its own fields.
        Dim Serializer As XmlSerializer = New XmlSerializer(Me.GetType)
        Dim Writer = New MemoryStream()
        Serializer.Serialize(Writer, Me)

        Serialize = Writer.ToArray
        Writer.Close()
    End Function

    ''' <summary>
    ''' T must be the concrete type that was serialized, because the serializer is built for T and
    ''' the result is converted to T implicitly.
    ''' </summary>
    Public Shared Function Deserialize(Of T As PipeMessageBase)(ByVal Bytes As Byte()) As T
        Dim Serializer As XmlSerializer = New XmlSerializer(GetType(T))
        Dim Reader = New MemoryStream(Bytes)
        Deserialize = Serializer.Deserialize(Reader)
        Reader.Close()
    End Function
End Class
