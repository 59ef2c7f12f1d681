' Plain data record for one sensor node: radio MAC address, device and sensor IDs, serial number,
' display name, channel count, a correction coefficient and a flag for an edited name. The
' constructor sets every field through its property. With no arguments you get MAC 0, device ID
' 255, sensor ID 0, the default serial number and name, zero channels and coefficient, and
' NameEdit False. The properties store and return values without any checks.
Option Explicit On

Public Class clsSenser
    Const C_DEF_MACADRS As Long = &H0&
    ''' <summary>
    ''' 255 is the device ID used when none is given. clsTest reports the same value as its fixed
    ''' device ID.
    ''' </summary>
    Const C_DEF_DID As Byte = &HFF&
    Const C_DEF_SID As Byte = &H0&
    Const C_DEF_SERIAL_NUM As String = ""
    Const C_DEF_NAME As String = ""
    Const C_DEF_COEFFICIENT As Integer = 0          ''補正値
    Const C_DEF_DCML As Integer = 0                     ''少数店桁数

    Private m_MACAdrs As ULong
    Private m_Did As Byte
    Private m_Sid As Byte
    Private m_SerialNum As String
    Private m_Name As String
    Private m_CHnum As String
    Private m_Coefficient As Integer
    Private m_NameEdit As Boolean

    ''' <summary>
    ''' All parameters are optional, so callers may pass a leading subset or use named arguments.
    ''' Each value goes through the public property, so any logic placed in a setter also applies
    ''' during construction.
    ''' </summary>
    Public Sub New(Optional ByVal macAdrs As ULong = C_DEF_MACADRS, _
                   Optional ByVal did As Byte = C_DEF_DID, _
                   Optional ByVal sid As Byte = C_DEF_SID, _
                   Optional ByVal serialNum As String = C_DEF_SERIAL_NUM, _
                   Optional ByVal name As String = C_DEF_NAME, _
                   Optional ByVal chNum As Integer = 0, _
                   Optional ByVal coefficient As Integer = 0, _
                   Optional ByVal nameEdit As Boolean = False)

        Me.MACAdrs = macAdrs
        Me.Did = did
        Me.Sid = sid
        Me.SerialNum = serialNum
        Me.Name = name
        Me.CHNum = chNum
        Me.Coefficient = coefficient
        Me.NameEdit = nameEdit
    End Sub

    ''' <summary>
    ''' Stored as ULong so a full 64-bit MAC value fits with no sign bit.
    ''' </summary>
    Public Property MACAdrs() As ULong
        Get
            Return m_MACAdrs
        End Get
        Set(ByVal value As ULong)
            m_MACAdrs = value
        End Set
    End Property

    Public Property Did() As Byte
        Get
            Return m_Did
        End Get
        Set(ByVal value As Byte)
            m_Did = value
        End Set
    End Property

    Public Property Sid() As Byte
        Get
            Return m_Sid
        End Get
        Set(ByVal value As Byte)
            m_Sid = value
        End Set
    End Property

    Public Property SerialNum() As String
        Get
            Return m_SerialNum
        End Get
        Set(ByVal value As String)
            m_SerialNum = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property CHNum() As Integer
        Get
            Return m_CHnum
        End Get
        Set(ByVal value As Integer)
            m_CHnum = value
        End Set
    End Property

    Public Property Coefficient() As Integer
        Get
            Return m_Coefficient
        End Get
        Set(ByVal value As Integer)
            m_Coefficient = value
        End Set
    End Property

    Public Property NameEdit() As Boolean
        Get
            Return m_NameEdit
        End Get
        Set(ByVal value As Boolean)
            m_NameEdit = value
        End Set
    End Property

End Class
