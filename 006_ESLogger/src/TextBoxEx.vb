' A multiline, non-wrapping TextBox that inserts its own line breaks. Assigning Text passes the
' value through AddNewLineString, which measures the growing line with TextRenderer against the
' control width and starts a new line before the character that would overflow. TextNewLine wraps
' text the same way for any given TextBox. It walks the string by Shift_JIS byte positions through
' MidB, so a double-byte character is taken whole.
Imports System.Text

Public Class TextBoxEx
    Inherits System.Windows.Forms.TextBox


#Region "コンストラクタ / プロパティ"
    ''' <summary>
    ''' Automatic word wrap is off, so lines split only where line breaks have been inserted.
    ''' </summary>
    Public Sub New()
        MyBase.Multiline = True
        MyBase.WordWrap = False
    End Sub
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' Null becomes an empty string, so the wrapping loop runs zero times and the box is
            ' cleared.
            MyBase.Text = Me.AddNewLineString(If(value, ""))
        End Set
    End Property
#End Region

    Private Function AddNewLineString(ByVal textString As String) As String
        Dim newTextString As String
        Dim hikandoString As String
        Dim hikandoStringSize As Size

        Dim i As Integer

        newTextString = ""
        hikandoString = ""
        For i = 0 To textString.Length - 1

            '１文字ずつ判定する場合
            Dim thisString As String = textString.Substring(i, 1)
            hikandoString += thisString
            '1行で描画してどのくらいの長さになるか測定する
            hikandoStringSize = TextRenderer.MeasureText(hikandoString, Me.Font)

            'TextBoxの幅を超えた時は改行する
            If Me.Size.Width < hikandoStringSize.Width Then
                '１つ前に追加した文字を削って改行文字を追加し、その後に文字を追加する 
                newTextString += vbNewLine + textString.Substring(i, 1)
                ' The overflowing character starts the next measured line. For example, if "ab"
                ' measures 90 and "abc" measures 110 in a box 100 wide, the result is "ab", a line
                ' break, then "c", and measuring restarts from "c".
                hikandoString = textString.Substring(i, 1)
            Else
                newTextString += textString.Substring(i, 1)
            End If
        Next

        Return newTextString
    End Function

    Public Function TextNewLine(ByVal stTarget As String, ByVal txtTarget As TextBox) As String

        '引数 1= 反映する文字列 2= 反映するテキストﾎﾞｯｸｽ

        TextNewLine = ""

        Dim bArr() As Byte, i As Int32, strMoji As String, strNewline As String

        i = 1 : strMoji = "" : strNewline = ""
        Do

            '一文字取り出し
            strMoji = MidB(stTarget, i, 1)
            bArr = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(strMoji)

            '全ての文字列を抽出が終わったら抜ける
            If strMoji = "" Then Exit Do

            '全角文字の場合、２バイト目の文字は無視する
            If (bArr(0) >= &H81 And bArr(0) <= &H9F) Or (bArr(0) >= &HE0 And bArr(0) <= &HEF) Then
                ' A lead byte in 0x81–0x9F or 0xE0–0xEF is the first byte of a two-byte Shift_JIS
                ' character, so both bytes are read and i skips past the second.
                strMoji = MidB(stTarget, i, 2) : i = i + 1
            End If

            '描画が改行に達したら
            If txtTarget.Size.Width <= TextRenderer.MeasureText(strNewline & strMoji, txtTarget.Font).Width Then
                ' The test uses <=, so here a line exactly as wide as the box also breaks, unlike
                ' the strict < in AddNewLineString.
                TextNewLine = TextNewLine & strNewline & vbNewLine & strMoji : strNewline = ""
            Else
                strNewline = strNewline & strMoji
            End If
            i = i + 1
        Loop

        ' The last, unfinished line has not been appended yet.
        TextNewLine = TextNewLine & strNewline

    End Function

    ' 引数で指定されたバイト数の部分文字列(文字列オブジェクト)を取得する
    '======================================================================
    '  引数説明
    '     stTarget  … 対象文字列
    '     iStart    … 開始位置
    '     iByteSize … バイト数
    '----------------------------------------------------------------------
    '  戻り値 Function MidB = 引数で指定されたバイト数の部分文字列 
    '======================================================================
    Public Function MidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String

        Dim bt() As Byte

        'ShiftJISの場合
        Dim encord As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        '全体のバイト数を取得
        Dim lenAll As Integer = encord.GetByteCount(stTarget)
        MidB = ""

        bt = encord.GetBytes(stTarget)

        If stTarget.Length = 0 Then
            Return ""
        Else
            ' iStart is 1-based; this converts it to an index into bt.
            iStart -= 1
            ' When the start is exactly one past the last byte, iByteSize is clipped to zero and
            ' "" is returned, which is how TextNewLine's loop ends. For example, with 5 bytes,
            ' start 5 and size 2 give index 4 and size 1.
            If lenAll < (iStart) Then
                Return ""
            ElseIf lenAll < (iStart + iByteSize) Then
                iByteSize = lenAll - (iStart)
            End If
            MidB = encord.GetString(bt, iStart, iByteSize)
        End If

    End Function


End Class
