' Sorts the flat fragment chain of one source file into buckets: directives into IncludeList,
' classes into ClassList, functions into MethodList, and other ';'-terminated statements into
' SubCodeList. MakeFileFrag drives the walk. It collects consecutive COMMENT fragments as text and
' passes them to pParseOne, which consumes one item and returns the start of the rest with ElmPre
' cleared. Classes and functions are handed to CCodeFragmentClass and CCodeFragmentMethod for
' parsing. Afterwards, the trailing run of #define directives moves to DefineList. Delete releases
' every bucket.
Imports System.Text
Imports Util

Public Class CCodeFragmentFile
    Public Comment As String = ""
    Public IncludeList As CList = New CList() ' directive Only Include # 以外
    Public DefineList As CList = New CList()  ' # define
    Public SubCodeList As CList = New CList()
    Public MethodList As CList = New CList()
    Public ClassList As CList = New CList()

    ''' <summary>
    ''' Fragment lists are released with DeleteAll, children included; class and method objects
    ''' release through their own Delete.
    ''' </summary>
    Public Overridable Sub Delete()
        Me.pDelListFrag(Me.IncludeList)
        Me.pDelListFrag(Me.DefineList)
        Me.pDelListFrag(Me.SubCodeList)
        For Each oSwitchFunc As CCodeFragmentMethod In MethodList
            oSwitchFunc.Delete()
        Next
        For Each oSwitchClass As CCodeFragmentClass In Me.ClassList
            oSwitchClass.Delete()
        Next
        MethodList.Clear()
        Me.ClassList.Clear()
    End Sub
    Private Sub pDelListFrag(v_lstTarget As CList)
        For Each oElm As CCodeFragment In v_lstTarget
            oElm.DeleteAll()
        Next
        v_lstTarget.Clear()
    End Sub
 
    ''' <summary>
    ''' Comment lines accumulate until the next non-comment item, which receives them as one text
    ''' with a line break after each; the buffer is then emptied.
    ''' </summary>
    Public Sub MakeFileFrag(v_oStartElm As CCodeFragment)
        Dim oCurFrag As CCodeFragment
        Dim oNextFrag As CCodeFragment = Nothing
        Dim oCurComment As StringBuilder = New StringBuilder()

        oCurFrag = v_oStartElm
        Do While (oCurFrag IsNot Nothing)
            If (oCurFrag.Mode = CCodeFragment.EMode.COMMENT) Then
                oCurComment.AppendLine(oCurFrag.Code)
                oNextFrag = oCurFrag.ElmNext
            Else
                oNextFrag = Me.pParseOne(oCurFrag, oCurComment.ToString())
                oCurComment.Length = 0
            End If
            oCurFrag = oNextFrag
        Loop
        ' Walks IncludeList backwards and moves each directive whose text after the first
        ' character starts with "define" to the front of DefineList, keeping their order. It stops
        ' at the first other directive. For example, [#include a, #define X, #define Y] leaves
        ' [#include a] and gives DefineList [#define X, #define Y].
        With Me.IncludeList
            For i As Integer = .Count - 1 To 0 Step -1
                Dim o As Object = CType(.Item(i), Object)
                Dim oFrag As CCodeFragment = DirectCast(o, CCodeFragment)
                If (oFrag IsNot Nothing) Then
                    Dim sDbg As String = oFrag.Code.Substring(1)
                    If (sDbg.StartsWith("define")) Then
                        Call .Remove(i)
                        Call Me.DefineList.InsertFirst(oFrag, Nothing)
                    Else
                        Exit For
                    End If
                End If
            Next
        End With

    End Sub
    ''     １つのFileを解析する。
    ''     ファイルコメントが存在する場合は、そこまで。
    ''     class または、global 関数が存在する場合は、解析を行い、
    ''     関数が存在する場合は、関数を解析する。
    Private Function pParseOne(
        v_oTargetFrag As CCodeFragment,
        v_sComment As String) As CCodeFragment

        Dim oStartElm As CCodeFragment = v_oTargetFrag
        Dim oCurFrag As CCodeFragment = oStartElm.ElmNext
        Dim oNext As CCodeFragment
        Dim eNowMode As CCodeFragment.EMode


        eNowMode = oStartElm.Mode
        oNext = oCurFrag
        Select Case eNowMode
            Case CCodeFragment.EMode.DIRECTIVE
                oNext = oStartElm.ElmNext
                Call Me.IncludeList.Add(oStartElm, Nothing)
                oStartElm.ElmNext = Nothing
            Case CCodeFragment.EMode.QUART
                oStartElm.ElmNext = Nothing

            Case CCodeFragment.EMode.OTHER
                Dim oClassStartCur As CCodeFragment = Nothing
                Dim oMethodStartCur As CCodeFragment = Nothing

                If (CCodeFragmentClass.ChkClass(oStartElm, oClassStartCur)) Then
                    Dim oClass As CCodeFragmentClass = New CCodeFragmentClass()

                    oNext = oClass.Parse(oStartElm, oClassStartCur, v_sComment)
                    Call Me.ClassList.Add(oClass, Nothing)
                    oStartElm.ElmNext = Nothing
                ElseIf (CCodeFragmentMethod.ChkFunc(oStartElm, oMethodStartCur)) Then

                    Dim oFunc As CCodeFragmentMethod = New CCodeFragmentMethod
                    oNext = oFunc.ParseFunc(oStartElm, oMethodStartCur, v_sComment)
                    Call Me.MethodList.Add(oFunc, Nothing)
                    oStartElm.ElmNext = Nothing
                ElseIf (oStartElm.HasStrToEnd(";")) Then
                    oNext = CCodeFragmentFile.GetOneSentence(oStartElm)
                    Call Me.SubCodeList.Add(oStartElm, Nothing)
                End If
            Case Else
                oStartElm.ElmNext = Nothing
        End Select
        ' Clearing ElmPre makes the returned fragment the head of an independent chain for the
        ' next pass.
        If (oNext IsNot Nothing) Then
            oNext.ElmPre = Nothing
        End If
        Return oNext
    End Function

    ''' <summary>
    ''' Cuts the chain just before the first ';'. The ';' is detached from both parts, and the
    ''' fragment after it is returned. For example, "i", "++", ";", "x" leaves the chain "i ++" and
    ''' returns "x". Without a ';', nothing is cut and the original next fragment is returned.
    ''' </summary>
    Public Shared Function GetOneSentence(
        v_oStartFrag As CCodeFragment
    ) As CCodeFragment
        Dim oCurFrag As CCodeFragment = v_oStartFrag
        Dim oNext As CCodeFragment = v_oStartFrag.ElmNext
        Dim oPre As CCodeFragment = v_oStartFrag  ' e.g.  i++  protected: u08 hoge; のような場合用

        Do While (oCurFrag IsNot Nothing)
            If (oCurFrag.Code = ";") Then
                oPre.ElmNext = Nothing
                oCurFrag.ElmPre = Nothing
                oNext = oCurFrag.ElmNext
                Exit Do
            End If
            oPre = oCurFrag
            oCurFrag = oCurFrag.ElmNext
        Loop
        Return oNext
    End Function

End Class
