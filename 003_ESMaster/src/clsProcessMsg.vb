' Collects the Win32 pieces for finding another top-level window and sending it messages: message
' numbers, the WM_COPYDATA payload structure and user32 declarations. FindWindow returns the
' handle of a window whose class name or title matches, or IntPtr.Zero when none does. SendMessage
' blocks until the target window has processed the message. One overload passes an integer lParam,
' and the other passes a COPYDATASTRUCT by reference, which the marshaller hands over as a
' pointer. PostMessage only queues the message and returns at once. Declare statements are
' implicitly Shared, so nothing here needs an instance.
Option Explicit On

Public Class clsProcessMsg

#Region "Win32API"
    ''' <summary>
    ''' 74 (0x4A) is the standard WM_COPYDATA message. 1024 (0x400) and 32768 (0x8000) are the Win32
    ''' WM_USER and WM_APP bases, from which private message numbers count upward.
    ''' </summary>
    Public Const WM_COPYDATA As Integer = 74
    Public Const WM_USER As Integer = 1024
    Public Const WM_APP As Integer = 32768
    ''' <summary>
    ''' These are application-defined wParam values sent with a message, and the receiving window
    ''' has to use the same numbers to tell them apart.
    ''' </summary>
    Public Const WM_APP_WPARA_DISP As Integer = 10
    Public Const WM_APP_WPARA_DEL As Integer = 20

    ''------------------------------------------------------------------------------------------------
    ''関数名 Structure　ウィンドウ紐付け情報
    ''機能   ウィンドウに紐付ける情報
    ''------------------------------------------------------------------------------------------------
    Public Structure COPYDATASTRUCT
        ''' <summary>
        ''' The receiver gets dwData unchanged, so it can be used to say what kind of payload
        ''' follows.
        ''' </summary>
        Public dwData As Integer  'ユーザーその
        ''' <summary>
        ''' cbData is not computed here. The caller sets it to the byte length of the data that
        ''' lpData refers to.
        ''' </summary>
        Public cbData As Integer  'データのバイト
        ''' <summary>
        ''' Because this field is a String, the marshaller passes a native copy of the text and
        ''' gives the receiver its address.
        ''' </summary>
        Public lpData As String 'データへのポインタ
    End Structure

    ''------------------------------------------------------------------------------------------------
    ''関数名 FindWindow(API)
    ''機能   指定された文字列と一致するクラス名やタイトルを持つウィンドウのハンドルを返す
    ''------------------------------------------------------------------------------------------------
    Public Declare Auto Function FindWindow _
                                         Lib "user32.dll" _
                                                     (ByVal lpClassName As String, _
                                                      ByVal lpWindowName As String) _
                                                                                     As IntPtr

    ''------------------------------------------------------------------------------------------------
    ''関数名 SendMessage (API) 
    ''機能   メッセージを送る
    ''------------------------------------------------------------------------------------------------
    Public Declare Auto Function SendMessage Lib "user32.dll" ( _
                             ByVal hWnd As IntPtr, _
                             ByVal wMsg As Int32, _
                             ByVal wParam As Int32, _
                             ByVal lParam As Int32 _
                             ) As Int32

    ''------------------------------------------------------------------------------------------------
    ''関数名 SendMessage (API) COPYDATASTRUCT渡される構造体型オーバーロード
    ''機能   メッセージを送る
    ''------------------------------------------------------------------------------------------------
    Public Declare Auto Function SendMessage Lib "user32.dll" ( _
                                 ByVal hWnd As IntPtr, _
                                 ByVal wMsg As Int32, _
                                 ByVal wParam As Int32, _
                                 ByRef lParam As COPYDATASTRUCT _
                                 ) As Int32

    ''------------------------------------------------------------------------------------------------
    ''関数名 PostMessage (API) 
    ''機能   メッセージを送る
    ''------------------------------------------------------------------------------------------------
    Public Declare Auto Function PostMessage Lib "user32.dll" ( _
                             ByVal hWnd As IntPtr, _
                             ByVal wMsg As Int32, _
                             ByVal wParam As Int32, _
                             ByVal lParam As Int32 _
                             ) As Int32

#End Region


End Class
