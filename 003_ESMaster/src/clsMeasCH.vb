''' <summary>
''' Holds one measured channel: its identity (DID, SID, network and channel number), the value with
''' its decimal position, device error, RSSI level and four alarm bytes, plus a growable byte list.
''' clsESCom.fncGetMeasVal fills DID, SID, MeasKind, alarms, decimal position, device error, value
''' and RSSI. Alarm is the default indexed property with fixed indices 0–3, while Demand's setter
''' enlarges its array to fit the index written.
''' </summary>
Public Class clsMeasCH
    Private m_CHNo As Integer                 'CH番号
    Private m_NWNo As Integer               'NW番号
    Private m_Did As Byte                   'DevID
    Private m_Sid As Byte                   'SealID
    Private m_Name As String                '名称
    Private m_Coefficient As Integer        '係数（小数点位置）
    Private m_MeasKind As Integer           '測定種別
    Private m_MeasVal As Integer            '測定データ
    Private m_RSSI As Byte                  '受信強度
    Private m_Dcml As Byte                  '少数点位置
    Private m_Alarm(3) As Byte              'アラームデータ
    Private m_DeviceErr As Byte             'デバイスエラー
    Private m_Demand(3) As Byte             'ノード番号

    Public Property CHNo() As Integer
        Get
            Return m_CHNo
        End Get
        Set(ByVal value As Integer)
            m_CHNo = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Byte over an Integer field, so values above 255 cannot be set through this
    ''' property.
    ''' </summary>
    Public Property NWNo() As Byte  'NWNo格納時の都合上、例外で
        Get
            Return m_NWNo
        End Get
        Set(ByVal value As Byte)
            m_NWNo = value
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
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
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
    Public Property MeasKind() As Integer
        Get
            Return m_MeasKind
        End Get
        Set(ByVal value As Integer)
            m_MeasKind = value
        End Set
    End Property
    Public Property MeasVal() As Integer
        Get
            Return m_MeasVal
        End Get
        Set(ByVal value As Integer)
            m_MeasVal = value
        End Set
    End Property

    Public Property RSSI() As Byte
        Get
            Return m_RSSI
        End Get
        Set(ByVal value As Byte)
            m_RSSI = value
        End Set
    End Property

    Public Property Dcml() As Byte
        Get
            Return m_Dcml
        End Get
        Set(ByVal value As Byte)
            m_Dcml = value
        End Set
    End Property
    ''' <summary>
    ''' Indices outside 0–3 throw; fncGetMeasVal writes 0–3 with each flag bit kept at its original
    ''' position.
    ''' </summary>
    Default Public Property Alarm(ByVal Index As Integer) As Byte
        Get
            Return m_Alarm(Index)
        End Get
        Set(ByVal value As Byte)
            m_Alarm(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Node number read for channel Index (CompoWay replies); grows with the index written.
    ''' </summary>
    Public Property Demand(ByVal Index As Integer) As Byte
        Get
            ' Reading past the highest index written, or past 3 before any growth, throws.
            Return m_Demand(Index)
        End Get
        Set(ByVal value As Byte)
            ' ReDim Preserve keeps earlier entries; e.g. writing index 6 grows the array to seven
            ' entries, leaving 4–5 at 0.
            If Index > UBound(m_Demand) Then ReDim Preserve m_Demand(Index)
            m_Demand(Index) = value
        End Set
    End Property

    Public Property DeviceErr() As Byte
        Get
            Return m_DeviceErr
        End Get
        Set(ByVal value As Byte)
            m_DeviceErr = value
        End Set
    End Property
End Class
