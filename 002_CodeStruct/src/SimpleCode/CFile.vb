' Models one output source file as lists of includes, constants, variables, enums, functions and
' nested classes, and renders it as C or Java text depending on the shared CCtrl.IsJava flag. The
' Add methods create a member, link it to this file through Parent and append it to the matching
' list. MakeCode turns constants, variables, functions and classes into text in a fixed order.
' GenSrc writes that text to OutputPath plus an extension; for C it also writes a header with an
' include guard built from FileNm and extern prototypes for public functions.
Namespace SimpleCode
Public Class CFile
    Inherits CBase

    Private m_lstIncludeList As New Util.CList
    Protected m_lstConstList As New Util.CList
    Protected m_lstVarList As New Util.CList
    Protected m_lstEnumList As New Util.CList
    Protected m_lstFuncList As New Util.CList
    Protected m_lstClassList As New Util.CList
    Protected m_lstCommentList As New Util.CList

    Private m_sOutputPath As String = ""
    Private m_sFileNm As String = ""

#Region "プロパティ"
    ''' <summary>
    ''' Path of the output file without an extension; GenSrc appends .java, .c or .h.
    ''' </summary>
    Public Property OutputPath() As String
        '
        '出力ディレクトリ
        '
        Get
            Return m_sOutputPath
        End Get
        Set(ByVal value As String)
            m_sOutputPath = value
        End Set
    End Property

    ''' <summary>
    ''' Used only for the header guard name, not for the written path.
    ''' </summary>
    Public Property FileNm() As String
        '
        'ファイル名
        '
        Get
            Return m_sFileNm
        End Get
        Set(ByVal value As String)
            m_sFileNm = value
        End Set
    End Property

    ''' <summary>
    ''' Indexer returning the list for a member kind; a value outside the enum returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property MemberList( _
            ByVal v_eKind As CMember.EMemberKind _
        ) As Util.CList
        '
        '指定メンバーのリスト
        '
        Get
            Select Case v_eKind
                Case CMember.EMemberKind.CONST_MEMBER
                    Return m_lstConstList
                Case CMember.EMemberKind.ENUM_MEMBER
                    Return m_lstEnumList
                Case CMember.EMemberKind.FUNC_MEMBER
                    Return m_lstFuncList
                Case CMember.EMemberKind.VAR_MEMBER
                    Return m_lstVarList
                Case CMember.EMemberKind.CLASS_MEMBER
                    Return m_lstClassList
                Case CMember.EMemberKind.INCLUDE_MEMBER
                    Return m_lstIncludeList
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Comment text keyed by member kind. Reading a kind that was never set gives "", and setting
    ''' either replaces an existing entry or adds a new one.
    ''' </summary>
    Public Property PreComment( _
            ByVal v_eKind As CMember.EMemberKind _
    ) As String
        Get
            With m_lstCommentList
                If .Contains(v_eKind) Then
                    Return .Item(v_eKind)
                Else
                    Return ""
                End If
            End With
        End Get

        Set(ByVal value As String)
            With m_lstCommentList
                If .Contains(v_eKind) Then
                    .Item(v_eKind) = value
                Else
                    .Add(value, v_eKind)
                End If
            End With
        End Set
    End Property
#End Region

#Region "メンバー追加"
    Public Sub AddInclude(ByVal v_sInclude As String)
        m_lstIncludeList.Add(v_sInclude)
    End Sub

    Public Function GetIncludeCode() As String
        Dim sb As New Util.CStrBuff

        For Each sInc As String In m_lstIncludeList
            Dim sIncCode As String = ""

            ' Java entries get 'import ' and ';' unless the trimmed text already starts with
            ' 'import ', so java.util.List becomes import java.util.List;. Other targets get
            ' '#include ' unless it is already there, so <stdio.h> becomes #include <stdio.h>.
            If IsJava() Then
                '
                'Java用
                '
                If sInc.Trim().StartsWith("import ") Then
                    'importを書く必要がある場合はそのまま出力
                    sIncCode = sInc
                Else
                    'importを書く必要がなければ、付加
                    sIncCode = "import " & sInc & ";"
                End If
            Else
                'Java以外
                If sInc.Trim().StartsWith("#include ") Then
                    sIncCode = sInc
                Else
                    sIncCode = "#include " & sInc
                End If
            End If

            sb.AppendLine(sIncCode)
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A class is not a CMember, so no Parent is set.
    ''' </summary>
    Public Function AddClass() As CClass
        Dim oNew As New CClass
        m_lstClassList.Add(oNew)
        Return oNew
    End Function

    Public Function AddFunc() As CFunc
        Dim oNew As New CFunc

        oNew.Parent = Me
        m_lstFuncList.Add(oNew)

        Return oNew
    End Function
    Public Function AddFunc(ByVal v_sDeclareCode As String, _
                            ByVal v_sInnerCode As String) As CFunc
        Dim f As CFunc = AddFunc()

        f.DeclareCode = v_sDeclareCode
        f.InnerCode = v_sInnerCode

        Return f
    End Function

    Public Function AddConst() As CConst
        Dim oNew As New CConst

        oNew.Parent = Me
        m_lstConstList.Add(oNew)

        Return oNew
    End Function
    Public Function AddConst(ByVal v_sCode As String) As CConst
        Dim c As CConst = AddConst()
        c.DeclareCode = v_sCode
        Return c
    End Function
    Public Function AddConst(ByVal v_sName As String, _
                              ByVal v_sValue As String, _
                              ByVal v_sComment As String) As CConst
        ' This constructor formats the declaration from CCtrl.IsJava at call time, so the language
        ' must be chosen before constants are added this way.
        Dim c As New CConst(v_sName, v_sValue, v_sComment)

        c.Parent = Me
        m_lstConstList.Add(c)
        Return c
    End Function


    Public Function AddVar() As CVar
        Dim oNew As New CVar

        oNew.Parent = Me
        m_lstVarList.Add(oNew)

        Return oNew
    End Function
    Public Function AddVar(ByVal v_sCode As String) As CVar
        Dim c As CVar = AddVar()
        c.DeclareCode = v_sCode
        Return c
    End Function
    Public Function AddVar(ByVal v_sName As String, _
                           ByVal v_sType As String, _
                           ByVal v_sValue As String, _
                           ByVal v_sComment As String) As CVar
        ' CVar builds type name = value; // comment without reading the language flag.
        Dim c As New CVar(v_sName, v_sType, v_sValue, v_sComment)

        c.Parent = Me
        m_lstVarList.Add(c)
        Return c
    End Function

    Public Function AddEnum() As CEnum
        Dim oNew As New CEnum
        oNew.Parent = Me
        m_lstEnumList.Add(oNew)
        Return oNew
    End Function
    Public Function AddEnum(ByVal v_sCode As String) As CEnum
        Dim c As CEnum = AddEnum()
        c.DeclareCode = v_sCode
        Return c
    End Function
#End Region

    ''' <summary>
    ''' Includes come first, then the members; a class reuses only the member part. A class's
    ''' namespace goes before the includes, as a Java package line must open the file.
    ''' </summary>
    Public Overrides Function MakeCode() As String
        Dim sbCode As New Util.CStrBuff

        ' Every nested class that has a namespace contributes a package line, written before the
        ' includes.
        For Each oClass As CClass In m_lstClassList
            If oClass.NameSpace_.Length > 0 Then
                sbCode.Append("package ")
                sbCode.AppendLine(oClass.NameSpace_ & ";")
                sbCode.AppendLine("")
            End If
        Next
        sbCode.AppendLine(GetIncludeCode())
        pMakeCodeWithoutInc(sbCode)

        Return sbCode.ToString()
    End Function

    ''' <summary>
    ''' Output order is constants, then variables, then (for C) static prototypes of non-public
    ''' functions so that bodies can call each other in any order, then function bodies, then
    ''' classes. A blank line follows each of the first groups. Enums are not written here.
    ''' </summary>
    Protected Sub pMakeCodeWithoutInc(ByVal sbCode As Util.CStrBuff)
        'グローバル定数
        For Each oConst As CConst In m_lstConstList
            sbCode.AppendLine(oConst.MakeCode())
        Next
        sbCode.AppendLine("")

        'グローバル変数
        For Each oVar As CVar In m_lstVarList
            sbCode.AppendLine(oVar.MakeCode())
        Next
        sbCode.AppendLine("")

        If IsJava() = False Then
            'Java以外の場合は、関数定義
            '(宣言)
            For Each oFunc As CFunc In m_lstFuncList
                If oFunc.Scope <> EScope.SC_PUBLIC Then
                    '関数Publicでない場合は、
                    'staticと同じ意になる。
                    Dim sFuncStatic As String

                    sFuncStatic = "static " + oFunc.DeclareCode + ";"
                    sbCode.AppendLine(sFuncStatic)
                End If
            Next
            sbCode.AppendLine("")
        End If

        '関数定義
        '(本体)
        For Each oFunc As CFunc In m_lstFuncList
            sbCode.AppendLine(oFunc.MakeCode())
        Next

        '
        'クラス
        '
        For Each oClass As CClass In m_lstClassList
            sbCode.AppendLine(oClass.MakeCode())
        Next
    End Sub

    Private Function pMakeHeaderCode() As String
        Dim sbCode As New Util.CStrBuff()

        ' A FileNm of util gives the guard _UTIL_H_DEF_.
        Dim sDef As String = "_" & FileNm.ToUpper() & "_H_DEF_"
        sbCode.AppendLine("#ifndef " & sDef)
        sbCode.AppendLine("#define " & sDef)

        sbCode.AppendLine("")

        sbCode.AppendLine(GetIncludeCode())

        sbCode.AppendLine("")

        For Each oFunc As CFunc In m_lstFuncList
            ' Only public functions get extern prototypes; the .c file carries static prototypes
            ' for the rest.
            If oFunc.Scope = EScope.SC_PUBLIC Then
                'publicの場合のみ出力
                Dim sExtern As String = "extern " + oFunc.DeclareCode + ";"
                sbCode.AppendLine(sExtern)
            End If
        Next
        sbCode.AppendLine("")

        sbCode.AppendLine("#endif // " & sDef)

        Return sbCode.ToString()
    End Function

    Public Function GenSrc(ByVal v_oFileIo As Util.CFileIo) As Boolean
        'ソース出力
        Dim sFileNm As String = OutputPath

        If IsJava() Then
            'java 拡張子 = .java
            sFileNm = sFileNm & ".java"
        Else
            'C,C++ 拡張子 = .c
            sFileNm = sFileNm & ".c"
        End If

        ' Returns False at the first failed write; for C, the .h is written only after the .c
        ' succeeds.
        If v_oFileIo.WriteFileConts(sFileNm, MakeCode(), False) = False Then
            Return False
        End If

        If IsJava() = False Then
            'ヘッダー出力
            sFileNm = OutputPath & ".h"

            If v_oFileIo.WriteFileConts(sFileNm, _
                                        pMakeHeaderCode(), _
                                        False) = False Then
                Return False
            End If
        End If

        Return True

    End Function
End Class
End Namespace
