' Plain record describing a device type: device ID, name, channel count, whether it has child
' nodes, and a list of option names. The properties store and return values without any checks.
Option Explicit On

Public Class clsType

    Private m_Did As Byte
    Private m_Name As String
    Private m_CHnum As Integer
    Private m_ChildNode As Boolean
    Private m_OptionName() As String

#Region "プロパティ"
    Public Property Did() As Byte
        Get
            Return m_Did
        End Get
        Set(ByVal Value As Byte)
            m_Did = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property CHNum() As Integer
        Get
            Return m_CHnum
        End Get
        Set(ByVal Value As Integer)
            m_CHnum = Value
        End Set
    End Property

    Public Property ChildNode() As Boolean
        Get
            Return m_ChildNode
        End Get
        Set(ByVal Value As Boolean)
            m_ChildNode = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored array itself, not a copy, so changes made through the result change this
    ''' object's option names. It is Nothing until it is assigned.
    ''' </summary>
    Public Property OptionName() As String()
        Get
            Return m_OptionName
        End Get
        Set(ByVal value As String())
            m_OptionName = value
        End Set
    End Property
#End Region

End Class
