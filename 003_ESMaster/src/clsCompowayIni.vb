''' <summary>
''' Holds one device definition: name, channel count, decimal places, a format code, and
''' string-array templates for the information and measurement request and response. clsCompoway
''' concatenates INFO_S or DEMAND_S elements as frame bodies and uses the lengths of the INFO_R and
''' DEMAND_R elements as field widths.
''' </summary>
Public Class clsCompowayIni
    Enum EN_FORMAT
        ''' <summary>
        ''' clsCompoway parses values as float whatever number Format holds.
        ''' </summary>
        EN_FLOAT = 0
    End Enum

    Private m_Name As String
    Private m_CHNUM As Integer
    Private m_DECIMAL As Integer
    Private m_FORMAT As Integer
    Private m_INFO_S() As String
    Private m_INFO_R() As String
    Private m_DEMAND_S() As String
    ''' <summary>
    ''' Each element's length sets a field width. Indices 0 to 5 are header fields, and channel
    ''' fields follow from index 6 in pairs of a skipped field and a data field.
    ''' </summary>
    Private m_DEMAND_R() As String
    Private m_OPTIONNAME() As String

    Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Property ChNum() As Integer
        Get
            Return m_CHNUM
        End Get
        Set(ByVal value As Integer)
            m_CHNUM = value
        End Set
    End Property

    Property Dec() As Integer
        Get
            Return m_DECIMAL
        End Get
        Set(ByVal value As Integer)
            m_DECIMAL = value
        End Set
    End Property

    Property Format() As Integer
        Get
            Return m_FORMAT
        End Get
        Set(ByVal value As Integer)
            m_FORMAT = value
        End Set
    End Property

    Property INFO_S() As String()
        Get
            Return m_INFO_S
        End Get
        Set(ByVal value As String())
            m_INFO_S = value
        End Set
    End Property

    Property INFO_R() As String()
        Get
            Return m_INFO_R
        End Get
        Set(ByVal value As String())
            m_INFO_R = value
        End Set
    End Property

    Property DEMAND_S() As String()
        Get
            Return m_DEMAND_S
        End Get
        Set(ByVal value As String())
            m_DEMAND_S = value
        End Set
    End Property

    Property DEMAND_R() As String()
        Get
            Return m_DEMAND_R
        End Get
        Set(ByVal value As String())
            m_DEMAND_R = value
        End Set
    End Property

    Property OptionName() As String()
        Get
            Return m_OPTIONNAME
        End Get
        Set(ByVal value As String())
            m_OPTIONNAME = value
        End Set
    End Property

End Class
