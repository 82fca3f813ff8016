' Wraps a StringBuilder so that text can be built through chained calls: every method that changes
' the buffer returns the same instance, as in Append(...).AppendLine(). ToString returns the text
' built so far. RemoveIndent in the search helpers collects its lines this way.
Imports System.Text

Public Class CStrBuff
    '-------------------------------------------------------------------------------
    ' メンバー変数宣言

    Private m_sbBuff As StringBuilder

    '-------------------------------------------------------------------------------
    ' コンストラクタ

    Public Sub New()
        m_sbBuff = New StringBuilder()
    End Sub

    '-------------------------------------------------------------------------------
    ' プロパティ系定義

    Public Property Len() As Integer
        Get
            Return m_sbBuff.Length
        End Get
        Set(ByVal Value As Integer)
            ' A smaller value truncates the text; a larger one pads it with null characters, as
            ' StringBuilder.Length does.
            m_sbBuff.Length = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    ' バッファをクリア

    Public Function Clear() As CStrBuff

        ' Setting Length to 0 empties the buffer while keeping the same builder instance.
        m_sbBuff.Length = 0

        Return Me
    End Function

    '-------------------------------------------------------------------------------
    ' バッファに改行を追加

    Public Function AppendLine() As CStrBuff

        ' The terminator is Environment.NewLine, which StringBuilder.AppendLine uses.
        m_sbBuff.AppendLine()

        Return Me
    End Function

    '-------------------------------------------------------------------------------
    ' バッファに文字列+改行を追加

    Public Function AppendLine(ByVal v_sStr As String) As CStrBuff

        m_sbBuff.AppendLine(v_sStr)

        Return Me
    End Function

    '-------------------------------------------------------------------------------
    ' バッファに文字列を追加

    Public Function Append(ByVal v_sStr As String) As CStrBuff

        m_sbBuff.Append(v_sStr)

        Return Me
    End Function

    '-------------------------------------------------------------------------------
    ' バッファに文字列を挿入

    Public Function Insert(ByVal v_iIdx As Integer, ByVal v_sStr As String) As CStrBuff

        ' v_iIdx must lie within 0..Len, or StringBuilder raises an exception.
        m_sbBuff.Insert(v_iIdx, v_sStr)

        Return Me
    End Function

    '-------------------------------------------------------------------------------
    ' バッファから文字列を削除

    Public Function Remove(ByVal v_iIdx As Integer, ByVal v_iLen As Integer) As CStrBuff

        m_sbBuff.Remove(v_iIdx, v_iLen)

        Return Me
    End Function

    '-------------------------------------------------------------------------------
    ' バッファ内の文字列を検索置き換える

    Public Function Replace(ByVal v_sOld As String, ByVal v_sNew As String) As CStrBuff

        ' Replaces every occurrence in the buffer, not only the first.
        m_sbBuff.Replace(v_sOld, v_sNew)

        Return Me
    End Function

    '-------------------------------------------------------------------------------
    ' バッファの内容を文字列化する

    Public Overrides Function ToString() As String

        Return m_sbBuff.ToString()
    End Function

End Class
