' Holds one network made of a parent sensor node and a fixed-size array of child sensor nodes, and
' totals their channels. Set the child count through ChildNodeNum before filling any ChildNodeInfo
' slot, because setting the count re-creates the array with every slot empty. ChNum reads the
' parent and every child slot, so the parent and all children must be assigned before it is read.
Option Explicit On

Public Class clsNetwork

    Private m_NWNo As Integer                       ' ネットワークＮｏ
    Private m_ChildNodeNum As Integer       ' 子ノード数
    Private m_Node_P As clsSenser                 ' 親ノード
    Private m_Node_C() As clsSenser               ' 子ノード

    ''' <summary>
    ''' Holds the last ChNum result. It is rebuilt and overwritten on every read of ChNum.
    ''' </summary>
    Private m_ChNum As Integer

#Region "プロパティ"
    ''------------------------------------------------------------------------------------------------
    ''関数名 プロパティ　ネットワークＮｏ
    ''機能   ネットワークNo
    ''------------------------------------------------------------------------------------------------
    Public Property NWNo() As Integer
        Get
            Return m_NWNo
        End Get
        Set(ByVal Value As Integer)
            m_NWNo = Value
        End Set
    End Property

    ''------------------------------------------------------------------------------------------------
    ''関数名 プロパティ　親ノード要素
    ''機能   親ノードの情報を代入
    ''------------------------------------------------------------------------------------------------
    Public Property ParentNodeInfo() As clsSenser
        Get
            Return m_Node_P
        End Get
        Set(ByVal value As clsSenser)
            m_Node_P = value
        End Set
    End Property

    ''------------------------------------------------------------------------------------------------
    ''関数名 プロパティ　子ノード数
    ''機能   子ノード数を出力します
    ''------------------------------------------------------------------------------------------------
    Public Property ChildNodeNum() As Integer
        Get
            Return m_ChildNodeNum
        End Get
        Set(value As Integer)
            m_ChildNodeNum = value
            ' ReDim without Preserve drops any children already stored and leaves each slot
            ' Nothing. A count of 0 gives an empty array with upper bound -1.
            ReDim m_Node_C(m_ChildNodeNum - 1)
        End Set
    End Property


    ''------------------------------------------------------------------------------------------------
    ''関数名 プロパティ　子ノード要素
    ''機能   子ノードの情報を代入します
    ''------------------------------------------------------------------------------------------------
    Public Property ChildNodeInfo(ByVal Index As Integer) As clsSenser
        Get
            ' Index is zero-based and must be below ChildNodeNum, otherwise the array access
            ' throws IndexOutOfRangeException.
            Return m_Node_C(Index)
        End Get
        Set(ByVal value As clsSenser)
            m_Node_C(Index) = value
        End Set
    End Property

    Public ReadOnly Property ChNum() As Integer
        Get
            ''チャンネル数をセットする
            m_ChNum = m_Node_P.CHNum
            If m_ChildNodeNum > 0 Then
                For i As Integer = 0 To m_ChildNodeNum - 1
                    m_ChNum = m_ChNum + m_Node_C(i).CHNum
                Next
            End If
            Return m_ChNum
        End Get
    End Property
#End Region

End Class
