' Holds the label and prompt text for project, model, code-generation and search features in two
' languages, and returns the entry for the language currently selected. Each private field is a
' String array filled in the constructor with the Japanese text at index 0 and the English text at
' index 1. Callers get the single shared object through Inst, which builds it and then calls Init
' on first use. Every public member then indexes its array with pLang, reading both the array and
' pLang through the shared field rather than through the object it is called on. So Inst must have
' run before any member is read, and pLang must be 0 or 1.
Imports System
Imports Util.CLanguageUtil

''' <summary>
''' Declares no language logic of its own: pLang and Init are used as members of the instance but
''' are not declared here, so they are reached through CComResBase or the imports. This class only
''' adds the text tables and their lookups.
''' </summary>
Public Class CMainWordRes
        Inherits CComResBase

        ''' <summary>
        ''' Stays Nothing until Inst first runs, and afterwards always points at the same object.
        ''' Every property below reads its array and pLang through this field, not through Me, so
        ''' any instance built with New answers with the shared object's text and language.
        ''' </summary>
        Private Shared m_oRes As CMainWordRes

    ''' <summary>
    ''' After construction each array in this block holds exactly two strings, with Japanese at
    ''' index 0 and English at index 1. The properties index the arrays with no bounds check. A
    ''' third language would therefore need a third entry in every array, and a missing entry raises
    ''' IndexOutOfRangeException when its property is read.
    ''' </summary>
    Private m_saNewPrj() As String              'プロジェクトの新規作成
        Private m_saOpenPrj() As String             'プロジェクトを開く
        Private m_saSave() As String                'プロジェクトを上書き保存
        Private m_saSaveModel() As String           'モデルを上書き保存
        Private m_saSaveAs() As String              'プロジェクトを別名で保存

    Private m_saPrjFrom() As String             '基となるプロジェクトを選択してください
    Private m_saPrjTo() As String               '作成するプロジェクトのパスを入力してください

    Private m_saChgToSharedPrj() As String       '共有プロジェクトを作成するパスを選択してください

    Private m_saSelectSharedPrj() As String      '共有プロジェクトを選択してください。

    Private m_saPrint() As String               '印刷
    Private m_saImportModel() As String         'モデルをインポート
    Private m_saExportModel() As String         'モデルをエクスポート
    Private m_saPrjConfig() As String           'Project config
    Private m_saModeler() As String             'modeler
    Private m_saConf() As String                'env
    Private m_saHelp() As String                'help
    Private m_saVerInfo() As String             'version info
    Private m_saDataType() As String            'データ型
    Private m_saPrjFile() As String             'プロジェクトファイル
    Private m_saSharedPrj() As String            '共有プロジェクト
    Private m_saSharedPrjMgrFile() As String    '共有プロジェクト管理ファイル

    Private m_saGenTarget() As String           '生成対象
    Private m_saGenAllModel() As String         '全モデル
    Private m_saGenUnderTask() As String        'タスク配下のみ
    Private m_saGenUnderLogic() As String       'ロジック配下のみ
    Private m_saNoPf() As String                'プラットフォームモデルを使用しない
    Private m_saGenPfOnly() As String           'プラットフォームモデルのみ
    Private m_saGenUserSpecified() As String    'ユーザ指定モデル

    'プラットフォーム言語
    Private m_saPlatformC() As String           'C言語
    Private m_saPlatformArduino() As String     'Arduino
    Private m_saPlatformGainer() As String      'Gainer

    Private m_saSelectEachTime() As String  '毎回選択する
    Private m_saFixed() As String  '固定
    Private m_saTabClmCnt() As String  'タブのカラム数
    Private m_saTabClms() As String    'カラム
    Private m_saNotExchange() As String  '変換しない
    Private m_saOutputMemoOfLogic() As String  'ロジックのメモを出力
    Private m_saBuildDelay() As String   'ディレイ


    Private m_saDocOutPath() As String    'Document output path

    Private m_saPrjName() As String      'プロジェクト名
    Private m_saSetPriorityRange() As String  'Priority range
    Private m_saPrjFilePath() As String    'Project file path
    Private m_saPrjPath() As String       'プロジェクトフォルダ
    Private m_saPrjSelect() As String  '作成方法
    Private m_saFrPrjFilePath() As String    'Base Project
    Private m_saPrjCreateVoid() As String    'Create void project
    Private m_saPrjCreateFrom() As String    'Create project by other project
    Private m_saPrjCreateCustom() As String    'Create project by specified information
    Private m_saPrjCreateFeature() As String    'Create feature model
    Private m_saPrjUsePf() As String    'Use platform model
    Private m_saPrjImport() As String    'Import
    Private m_saPrjImportMdl() As String    'Import model
    Private m_saPrjUseFrameword() As String    'Use framework

    Private m_saSysNm() As String       'システム名称
    Private m_saDtCntIn() As String    '外部入力データ数
    Private m_saDtCntOut() As String  '外部出力データ数

    Private m_saPrjFolder() As String       'プロジェクトフォルダ
    Private m_saModelOutFolder() As String    'モデルの出力フォルダ
    Private m_saCodeGenOutFolder() As String    '生成ソースの出力フォルダ
    Private m_saSrcFileNm() As String  '生成ソースのファイル名（.c.h ）
    Private m_saSrcFileOutPath() As String  '生成ソースの出力先
    Private m_saGenModel() As String    '生成対象モデル
    Private m_saFrameworkCode() As String  'フレームワークコード
    Private m_saDtAndValgrp() As String   'データと値グループ
    Private m_saPlatform() As String    'プラットフォーム
    Private m_saCodeLang() As String      'Code
    Private m_saUseDbl() As String        'DBLを使用
    Private m_saUseChar() As String        'CHを使用
    Private m_saUseS8U8() As String        'S8,U8を使用
    Private m_saOutputDefine() As String        '型定義ファイルの出力
    Private m_saInsertIdleTask() As String      'アイドルタスク挿入
    Private m_saGenTaskPrcMacro() As String      'タスク・プロセスのマクロ関数での出力
    Private m_saMainFuncIsVoid() As String      'main関数の型をvoid
    Private m_saBuildCmd() As String      'ビルドコマンド
    Private m_saLoadCmd() As String      'ロードコマンド
    Private m_saInputFromFile() As String  'ファイルから入力
    Private m_saOutputToFile() As String  'ファイルへ出力
    Private m_saWorkingDir() As String  '作業ディレクトリ

    Private m_saHowToGen() As String  '生成方法
    Private m_saPfCode() As String  'プラットフォームコード
    Private m_saStartOprt() As String  '開始処理
    Private m_saSelectByModel() As String  'モデル別
    Private m_saSelectByFeature() As String  '機能別


        Private m_saSearchString() As String            '検索文字列
        Private m_saReplaceString() As String        '置換文字列
        Private m_saSearchOfString() As String            '文字列の検索
        Private m_saReplaceOfString() As String        '文字列の置換

    Private m_saFixedText() As String        '固定テキスト
    Private m_saFreeText() As String        'フリーテキスト
    Private m_saGridText() As String        'グリッドテキスト

    Private m_saLogicRelease() As String        'ロジックをプロセスから解放

    ''' <summary>
    ''' Creates the shared object lazily. The constructor fills every array first, and only then is
    ''' Init called, so Init can rely on the tables existing. Later calls skip creation and return
    ''' the same object.
    ''' </summary>
    Public Shared ReadOnly Property Inst() As CMainWordRes
            Get
                ' The object is built only when the shared field is still empty. Once it is set,
                ' this branch is never taken again for the life of the process.
                If IsNothing(m_oRes) Then
                    m_oRes = New CMainWordRes
                    ' The field is assigned before Init runs. If Init throws, the next call to
                    ' Inst finds the field already set and returns the object without running Init
                    ' again.
                    m_oRes.Init()
                End If
                Return m_oRes
            End Get

        End Property

        ' Constructor
        Public Sub New()
        ' Each assignment replaces a Nothing field with a new two-element array literal, Japanese
        ' first and English second. No entry depends on another, so the order of these lines does
        ' not matter. Adding a new text means adding a field, a line here in the same order, and a
        ' property that indexes it.
        m_saNewPrj = {"プロジェクトの新規作成", "New Project"}
            m_saOpenPrj = {"プロジェクトを開く", "Open Project"}
            m_saSave = {"プロジェクトを上書き保存", "Save Project"}
            m_saSaveModel = {"モデルを保存", "Save Model"}
            m_saSaveAs = {"プロジェクトを別名で保存", "Save Project As"}

        m_saPrjFrom = {"基となるプロジェクトを選択してください", "Select Base Project"}
        m_saPrjTo = {"作成するプロジェクトのパスを入力してください", "Input New Project Path"}

        ' Unlike the PRJ_FROM and PRJ_TO prompts above, both entries of these two prompts end with
        ' a full stop. Callers receive them exactly as written.
        m_saChgToSharedPrj = {"共有プロジェクトを作成するパスを選択してください。", "Input the shared project path."}
        m_saSelectSharedPrj = {"共有プロジェクトを選択してください。", "Select the shared project file."}

        m_saPrint = {"印刷", "Print"}
            m_saImportModel = {"モデルをインポート", "Import Model"}
            m_saExportModel = {"モデルをエクスポート", "Export Model"}
            m_saPrjConfig = {"プロジェクト構成", "Project Configuration"}
            m_saModeler = {"モデラー", "Modeler"}
            m_saConf = {"環境設定", "Environment"}
            m_saHelp = {"ヘルプ", "Help"}
            m_saVerInfo = {"バージョン情報", "Version Information"}
            m_saDataType = {"データ型", "Data Type"}
            m_saPrjFile = {"プロジェクトファイル", "Project File"}
            m_saSharedPrj = {"共有プロジェクト", "Shared Project"}
            m_saSharedPrjMgrFile = {"共有プロジェクト管理ファイル", "Shared Project management file"}

            m_saGenTarget = {"生成対象", "Generate by"}
            m_saGenAllModel = {"全モデル", "All Model"}
            m_saGenUnderTask = {"タスク配下のみ", "Under Task Only"}
            m_saGenUnderLogic = {"ロジック配下のみ", "Under Logic Only"}
            m_saNoPf = {"プラットフォームモデルを使用しない", "Do not use Platform Model"}
            m_saGenPfOnly = {"プラットフォームモデルのみ", "Platform Model Only"}
            m_saGenUserSpecified = {"ユーザ指定モデル", "User Specified Model"}

            m_saPlatformC = {"C言語", "C Language"}
            ' Both entries of these two arrays are identical. PLATFORM_ARDUINO and PLATFORM_GAINER
            ' therefore return the same string for either language, though pLang must still be 0
            ' or 1.
            m_saPlatformArduino = {"Arduino", "Arduino"}
            m_saPlatformGainer = {"Gainer", "Gainer"}

            m_saSelectEachTime = {"毎回選択する", "Select Each Time"}
            m_saFixed = {"固定", "Fixed"}
            m_saTabClmCnt = {"タブのカラム数", "Tab Column Count"}
            m_saTabClms = {"カラム", "Columns"}
            m_saNotExchange = {"変換しない", "Do not exchange"}
            m_saOutputMemoOfLogic = {"ロジックのメモを出力", "Output memo of Logic"}
        m_saBuildDelay = {"ディレイ", "Delay"}

        m_saDocOutPath = {"ドキュメント出力パス", "Document output path"}

        m_saPrjName = {"プロジェクト名", "Project name"}
            m_saSetPriorityRange = {"プライオリティの範囲設定", "Set priority range"}
            m_saPrjFilePath = {"プロジェクトファイルパス", "Project file path"}
            ' The Japanese entry matches the one in m_saPrjFolder, but the English entries differ
            ' in capitalization: "Project folder" here and "Project Folder" there.
            m_saPrjPath = {"プロジェクトフォルダ", "Project folder"}
            m_saPrjSelect = {"作成方法", "How to create"}
        m_saFrPrjFilePath = {"基となるプロジェクト", "Base Project"}
        m_saPrjCreateVoid = {"空のプロジェクトを作成", "Create void project"}
        m_saPrjCreateFrom = {"別のプロジェクトを基に作成", "Create project by other project"}
        m_saPrjCreateCustom = {"内容を指定してプロジェクトを作成", "Create project by specified information"}
        m_saPrjCreateFeature = {"機能モデルを作成する", "Create Feature Model"}
        m_saPrjUsePf = {"プラットフォームモデルを使用する", "Use Platform Model"}
        m_saPrjImport = {"インポートする", "Import"}
        m_saPrjImportMdl = {"インポートするモデル", "Model to be imported"}
        m_saPrjUseFrameword = {"実行可能なコードを生成する", "Generate executable code"}
            m_saSysNm = {"システム名称", "System Name"}
            m_saDtCntIn = {"外部入力データ数", "External Input Data Count"}
            m_saDtCntOut = {"外部出力データ数", "External Output Data Count"}

            m_saPrjFolder = {"プロジェクトフォルダ", "Project Folder"}
            m_saModelOutFolder = {"モデル出力フォルダ", "Model Output Folder"}
            m_saCodeGenOutFolder = {"生成ソースの出力フォルダ", "Output Folder Of Generated Source"}
            ' The strings are returned exactly as written, full-width characters included. Callers
            ' that compare or measure them get those characters back.
            m_saSrcFileNm = {"生成ソースのファイル名（.c.h ）", "Source file name （.c.h)"}
            m_saSrcFileOutPath = {"生成ソースの出力先", "Output path"}
            m_saGenModel = {"生成対象モデル", "Genaration Target Model"}
            m_saFrameworkCode = {"フレームワークコード", "Framework Code"}
            m_saDtAndValgrp = {"データと値グループ", "Data and Value Group"}
            m_saPlatform = {"プラットフォーム", "Platform"}
            m_saCodeLang = {"コード", "Code"}
        ' Inside a VB string literal a doubled quote stands for one quote character. With pLang 1,
        ' USE_DBL therefore returns Use "DBL" (double), and the same applies to the CH and S8,U8
        ' entries below.
        m_saUseDbl = {"DBL(double)を使用", "Use ""DBL"" (double)"}
        m_saUseChar = {"CH(符号指定無char)を使用", "Use ""CH"" (no signedness char)"}
        m_saUseS8U8 = {"S8,U8(long long)を使用", "Use ""S8,U8"" (long long)"}
        m_saOutputDefine = {"型定義ファイルの出力", "Output file for type define"}
        m_saInsertIdleTask = {"アイドルタスク挿入", "Insert idle Task"}
        m_saGenTaskPrcMacro = {"タスク・プロセスをマクロ関数で出力", "Generate Task and Process by macro function"}
        m_saMainFuncIsVoid = {"main関数の型をvoidにする", "Return type of main function is void"}

        m_saBuildCmd = {"ビルドコマンド", "Build Command"}
            m_saLoadCmd = {"ロードコマンド", "Load Command"}
            m_saInputFromFile = {"ファイルから入力", "Input From File"}
            m_saOutputToFile = {"ファイルへ出力", "Output To File"}
            m_saWorkingDir = {"作業ディレクトリ", "Working Directory"}

        m_saHowToGen = {"生成方法", "Generation"}
        m_saPfCode = {"プラットフォームコード", "Platform Code"}
        m_saStartOprt = {"開始処理", "Start Process"}
        m_saSelectByModel = {"モデル別", "By Model"}
        m_saSelectByFeature = {"機能別", "By Feature"}

            m_saSearchString = {"検索文字列", "Search String"}
            m_saReplaceString = {"置換文字列", "Replacement String"}
            m_saSearchOfString = {"文字列の検索", "Search Of String"}
            m_saReplaceOfString = {"文字列の置換", "Replacement Of String"}


        m_saFixedText = {"固定テキスト", "Fixed Text"}
        m_saFreeText = {"フリーテキスト", "Free Text"}
        m_saGridText = {"グリッドテキスト", "Grid Text"}

        m_saLogicRelease = {"ロジックをプロセスから解放", "Release Logic from Process"}

    End Sub

    ''' <summary>
    ''' Works like every text member below: it takes the shared object's array and indexes it with
    ''' the shared object's pLang. With pLang 0 it returns the Japanese entry, with 1 it returns
    ''' "New Project", and any other value raises IndexOutOfRangeException. If Inst has never been
    ''' read, the shared field is Nothing and the read raises NullReferenceException.
    ''' </summary>
    Public ReadOnly Property NEW_PROJECT() As String
            Get
            Return m_oRes.m_saNewPrj(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property OPEN_PROJECT() As String
            Get
            Return m_oRes.m_saOpenPrj(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' The square brackets make this an escaped identifier, so it can share a keyword's
        ''' spelling. Callers still write the plain name SAVE.
        ''' </summary>
        Public ReadOnly Property [SAVE]() As String
            Get
            Return m_oRes.m_saSave(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property SAVE_MODEL() As String
            Get
            Return m_oRes.m_saSaveModel(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property SAVE_AS() As String
            Get
            Return m_oRes.m_saSaveAs(m_oRes.pLang)
            End Get
        End Property

    ''' <summary>
    ''' These return the two prompts for choosing a base project and entering the new project's
    ''' path. For example, with pLang 1 PRJ_TO yields "Input New Project Path".
    ''' </summary>
    Public ReadOnly Property PRJ_FROM() As String
        Get
            Return m_oRes.m_saPrjFrom(m_oRes.pLang)
        End Get
    End Property

    Public ReadOnly Property PRJ_TO() As String
        Get
            Return m_oRes.m_saPrjTo(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared-project prompts. With pLang 1, SELECT_SHARED_PRJ yields "Select the
    ''' shared project file." with its trailing period.
    ''' </summary>
    Public ReadOnly Property CHG_TO_SHARED_PRJ() As String
        Get
            Return m_oRes.m_saChgToSharedPrj(m_oRes.pLang)
        End Get
    End Property

    Public ReadOnly Property SELECT_SHARED_PRJ() As String
        Get
            Return m_oRes.m_saSelectSharedPrj(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The brackets escape the name as with SAVE. Callers use PRINT, and with pLang 1 it returns
    ''' "Print".
    ''' </summary>
    Public ReadOnly Property [PRINT]() As String
            Get
            Return m_oRes.m_saPrint(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property IMPORT_MODEL() As String
            Get
            Return m_oRes.m_saImportModel(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property EXPORT_MODEL() As String
            Get
            Return m_oRes.m_saExportModel(m_oRes.pLang)
            End Get
        End Property


        ''' <summary>
        ''' The property name is shorter than the field it reads, m_saPrjConfig. With pLang 1 it
        ''' returns "Project Configuration".
        ''' </summary>
        Public ReadOnly Property PRJ_CONF() As String
            Get
            Return m_oRes.m_saPrjConfig(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property MODELER() As String
            Get
            Return m_oRes.m_saModeler(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' CONF reads m_saConf, whose English entry is "Environment" and not a word built from the
        ''' property name.
        ''' </summary>
        Public ReadOnly Property CONF() As String
            Get
            Return m_oRes.m_saConf(m_oRes.pLang)
            End Get
        End Property

    Public ReadOnly Property HELP() As String
        Get
            Return m_oRes.m_saHelp(m_oRes.pLang)
        End Get
    End Property

    Public ReadOnly Property VER_INFO() As String
        Get
            Return m_oRes.m_saVerInfo(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Declared as a Function rather than a property, but it does the same lookup. With pLang 1 it
    ''' returns "Data Type".
    ''' </summary>
    Public Function DATA_TYPE() As String
            Return m_oRes.m_saDataType(m_oRes.pLang)
        End Function

        Public ReadOnly Property PRJ_FILE() As String
            Get
            Return m_oRes.m_saPrjFile(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property SHARED_PRJ() As String
            Get
            Return m_oRes.m_saSharedPrj(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property SHARED_PRJ_MGR_FILE() As String
            Get
            Return m_oRes.m_saSharedPrjMgrFile(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' Returns the heading for the generation-target choices, whose options follow. With pLang
        ''' 1 it returns "Generate by", and GEN_ALL_MODEL returns "All Model".
        ''' </summary>
        Public ReadOnly Property GEN_TARGET() As String
            Get
            Return m_oRes.m_saGenTarget(m_oRes.pLang)
            End Get
        End Property


        Public ReadOnly Property GEN_ALL_MODEL() As String
            Get
            Return m_oRes.m_saGenAllModel(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property GEN_UNDER_TASK() As String
            Get
            Return m_oRes.m_saGenUnderTask(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property GEN_UNDER_LOGIC() As String
            Get
            Return m_oRes.m_saGenUnderLogic(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' With pLang 0 this returns the Japanese text for not using the platform model. With 1 it
        ''' returns "Do not use Platform Model".
        ''' </summary>
        Public ReadOnly Property NO_PF() As String
            Get
            Return m_oRes.m_saNoPf(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property GEN_PF_ONLY() As String
            Get
            Return m_oRes.m_saGenPfOnly(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property GEN_USER_SPECIFIED() As String
            Get
            Return m_oRes.m_saGenUserSpecified(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' Only the C entry differs between languages. With pLang 0 it returns C言語, and with 1 it
        ''' returns "C Language".
        ''' </summary>
        Public ReadOnly Property PLATFORM_C() As String
            Get
            Return m_oRes.m_saPlatformC(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PLATFORM_ARDUINO() As String
            Get
            Return m_oRes.m_saPlatformArduino(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PLATFORM_GAINER() As String
            Get
            Return m_oRes.m_saPlatformGainer(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' With pLang 1 this returns "Select Each Time", and FIXED below returns "Fixed".
        ''' </summary>
        Public ReadOnly Property SELECT_EACH_TIME() As String
            Get
            Return m_oRes.m_saSelectEachTime(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property FIXED() As String
            Get
            Return m_oRes.m_saFixed(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' TAB_CLM_CNT and TAB_CLMS return separate labels: with pLang 1, "Tab Column Count" and
        ''' "Columns".
        ''' </summary>
        Public ReadOnly Property TAB_CLM_CNT() As String
            Get
            Return m_oRes.m_saTabClmCnt(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property TAB_CLMS() As String
            Get
            Return m_oRes.m_saTabClms(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property NOT_EXCHANGE() As String
            Get
            Return m_oRes.m_saNotExchange(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property OUTPUT_MEMO_OF_LOGIC() As String
            Get
            Return m_oRes.m_saOutputMemoOfLogic(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' Reads m_saBuildDelay, whose English entry is just "Delay".
        ''' </summary>
        Public ReadOnly Property BUILD_DELAY() As String
            Get
            Return m_oRes.m_saBuildDelay(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' With pLang 1 this returns "Document output path", all but the first word in lower case.
        ''' </summary>
        Public ReadOnly Property DOC_OUT_PATH() As String
            Get
            Return m_oRes.m_saDocOutPath(m_oRes.pLang)
            End Get
        End Property


        ''' <summary>
        ''' The property name is abbreviated but reads m_saPrjName. With pLang 1 it returns "Project
        ''' name".
        ''' </summary>
        Public ReadOnly Property PRJ_NM() As String
            Get
            Return m_oRes.m_saPrjName(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property SET_PRIORITY_RANGE() As String
            Get
            Return m_oRes.m_saSetPriorityRange(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_FILE_PATH() As String
            Get
            Return m_oRes.m_saPrjFilePath(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_PATH() As String
            Get
            Return m_oRes.m_saPrjPath(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_SELECT() As String
            Get
            Return m_oRes.m_saPrjSelect(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' The property name does not match the field it reads, m_saFrPrjFilePath. That field holds
        ''' the "Base Project" label, not a path.
        ''' </summary>
        Public ReadOnly Property FROM_PRJ_FILE_PATH() As String
            Get
            Return m_oRes.m_saFrPrjFilePath(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' These return the project-creation choices. With pLang 1 they give "Create void project",
        ''' "Create project by other project" and "Create project by specified information".
        ''' </summary>
        Public ReadOnly Property PRJ_CREATE_VOID() As String
            Get
            Return m_oRes.m_saPrjCreateVoid(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_CREATE_FROM() As String
            Get
            Return m_oRes.m_saPrjCreateFrom(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_CREATE_CUSTOM() As String
            Get
            Return m_oRes.m_saPrjCreateCustom(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' With pLang 1 this returns "Create Feature Model", with capitals that differ from the
        ''' field comment above.
        ''' </summary>
        Public ReadOnly Property PRJ_CREATE_FEATURE() As String
            Get
            Return m_oRes.m_saPrjCreateFeature(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_USE_PF() As String
            Get
            Return m_oRes.m_saPrjUsePf(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_IMPORT() As String
            Get
            Return m_oRes.m_saPrjImport(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PRJ_IMPORT_MDL() As String
            Get
            Return m_oRes.m_saPrjImportMdl(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' Reads m_saPrjUseFrameword. With pLang 1 it returns "Generate executable code", not a
        ''' word about frameworks.
        ''' </summary>
        Public ReadOnly Property PRJ_USE_FRAMEWORK() As String
            Get
            Return m_oRes.m_saPrjUseFrameword(m_oRes.pLang)
            End Get
        End Property


        ''' <summary>
        ''' These return the system-name label and the external input and output data-count labels.
        ''' For example, with pLang 1 DT_CNT_IN gives "External Input Data Count".
        ''' </summary>
        Public ReadOnly Property SYS_NM() As String
            Get
            Return m_oRes.m_saSysNm(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property DT_CNT_IN() As String
            Get
            Return m_oRes.m_saDtCntIn(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property DT_CNT_OUT() As String
            Get
            Return m_oRes.m_saDtCntOut(m_oRes.pLang)
            End Get
        End Property


        ''' <summary>
        ''' This and the next two members are Functions with the same lookup as the properties. With
        ''' pLang 1 PRJ_FOLDER returns "Project Folder", as noted at m_saPrjPath.
        ''' </summary>
        Public Function PRJ_FOLDER() As String
            Return m_oRes.m_saPrjFolder(m_oRes.pLang)
        End Function

        Public Function MODEL_OUT_FOLDER() As String
            Return m_oRes.m_saModelOutFolder(m_oRes.pLang)
        End Function

        ''' <summary>
        ''' The name uses SRC while the field is m_saCodeGenOutFolder. With pLang 1 it returns
        ''' "Output Folder Of Generated Source".
        ''' </summary>
        Public Function GEN_SRC_OUT_FOLDER() As String
            Return m_oRes.m_saCodeGenOutFolder(m_oRes.pLang)
        End Function


        ''' <summary>
        ''' With pLang 1 this returns "Source file name （.c.h)", characters exactly as stored.
        ''' </summary>
        Public ReadOnly Property SRC_FILE_NM() As String
            Get
            Return m_oRes.m_saSrcFileNm(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property SRC_FILE_OUT_PATH() As String
            Get
            Return m_oRes.m_saSrcFileOutPath(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property GEN_MODEL() As String
            Get
            Return m_oRes.m_saGenModel(m_oRes.pLang)
            End Get
        End Property


        ''' <summary>
        ''' The name is spelled FRAMEWORD_CODE, and callers must use that spelling. It reads
        ''' m_saFrameworkCode and with pLang 1 returns "Framework Code".
        ''' </summary>
        Public ReadOnly Property FRAMEWORD_CODE() As String
            Get
            Return m_oRes.m_saFrameworkCode(m_oRes.pLang)
            End Get
        End Property


        Public ReadOnly Property DT_AND_VALGRP() As String
            Get
            Return m_oRes.m_saDtAndValgrp(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property PLATFORM() As String
            Get
            Return m_oRes.m_saPlatform(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' Reads m_saCodeLang. With pLang 1 it returns "Code", and with 0 it returns コード.
        ''' </summary>
        Public ReadOnly Property CODE_LANG() As String
            Get
            Return m_oRes.m_saCodeLang(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' Returns the option label for the DBL type. Each of the next two members returns the CH
        ''' or S8,U8 label in the same doubled-quote form.
        ''' </summary>
        Public ReadOnly Property USE_DBL() As String
            Get
            Return m_oRes.m_saUseDbl(m_oRes.pLang)
            End Get
        End Property

    Public ReadOnly Property USE_CHAR() As String
        Get
            Return m_oRes.m_saUseChar(m_oRes.pLang)
        End Get
    End Property

    Public ReadOnly Property USE_S8_U8() As String
        Get
            Return m_oRes.m_saUseS8U8(m_oRes.pLang)
        End Get
    End Property

        Public ReadOnly Property OUTPUT_DEFINE() As String
            Get
            Return m_oRes.m_saOutputDefine(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property INSERT_IDLE_TASK() As String
            Get
            Return m_oRes.m_saInsertIdleTask(m_oRes.pLang)
            End Get
        End Property
    ''' <summary>
    ''' With pLang 1 this returns "Generate Task and Process by macro function".
    ''' </summary>
    Public ReadOnly Property GEN_TASK_PRC_MACRO() As String
        Get
            Return m_oRes.m_saGenTaskPrcMacro(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' With pLang 1 this returns "Return type of main function is void".
    ''' </summary>
    Public ReadOnly Property MAIN_FUNC_IS_VOID() As String
            Get
            Return m_oRes.m_saMainFuncIsVoid(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' These return the build and load command labels and the file input, file output and
        ''' working directory labels. For example, with pLang 1 LOAD_CMD gives "Load Command".
        ''' </summary>
        Public ReadOnly Property BUILD_CMD() As String
            Get
            Return m_oRes.m_saBuildCmd(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property LOAD_CMD() As String
            Get
            Return m_oRes.m_saLoadCmd(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property INPUT_FROM_FILE() As String
            Get
            Return m_oRes.m_saInputFromFile(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property OUTPUT_TO_FILE() As String
            Get
            Return m_oRes.m_saOutputToFile(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property WORKING_DIR() As String
            Get
            Return m_oRes.m_saWorkingDir(m_oRes.pLang)
            End Get
        End Property
    ''' <summary>
    ''' HOW_TO_GEN reads m_saHowToGen. With pLang 1 it returns "Generation", not a longer phrase.
    ''' </summary>
    Public ReadOnly Property HOW_TO_GEN() As String
        Get
            Return m_oRes.m_saHowToGen(m_oRes.pLang)
        End Get
    End Property

    Public ReadOnly Property PF_CODE() As String
        Get
            Return m_oRes.m_saPfCode(m_oRes.pLang)
        End Get
    End Property

    Public ReadOnly Property START_OPRT() As String
        Get
            Return m_oRes.m_saStartOprt(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' These return the two grouping choices. With pLang 1 they give "By Model" and "By Feature".
    ''' </summary>
    Public ReadOnly Property SELECT_BY_MODEL() As String
        Get
            Return m_oRes.m_saSelectByModel(m_oRes.pLang)
        End Get
    End Property

    Public ReadOnly Property SELECT_BY_FEATURE() As String
        Get
            Return m_oRes.m_saSelectByFeature(m_oRes.pLang)
        End Get
    End Property

        ''' <summary>
        ''' These four return the search and replace labels. With pLang 1, REPLACE_STRING gives
        ''' "Replacement String" and REPLACE_OF_STRING gives "Replacement Of String".
        ''' </summary>
        Public ReadOnly Property SEARCH_STRING() As String
            Get
                Return m_oRes.m_saSearchString(m_oRes.pLang)
            End Get
        End Property
        Public ReadOnly Property REPLACE_STRING() As String
            Get
                Return m_oRes.m_saReplaceString(m_oRes.pLang)
            End Get
        End Property
        Public ReadOnly Property SEARCH_OF_STRING() As String
            Get
                Return m_oRes.m_saSearchOfString(m_oRes.pLang)
            End Get
        End Property
        Public ReadOnly Property REPLACE_OF_STRING() As String
            Get
                Return m_oRes.m_saReplaceOfString(m_oRes.pLang)
            End Get
        End Property


    ''' <summary>
    ''' With pLang 1 this returns "Fixed Text". FREE_TEXT and GRID_TEXT follow the same pattern.
    ''' </summary>
    Public ReadOnly Property FIXED_TEXT() As String
            Get
                Return m_oRes.m_saFixedText(m_oRes.pLang)
            End Get
        End Property

        Public ReadOnly Property FREE_TEXT() As String
            Get
                Return m_oRes.m_saFreeText(m_oRes.pLang)
            End Get
        End Property

        ''' <summary>
        ''' The brackets escape the name, but callers write GRID_TEXT. With pLang 1 it returns "Grid
        ''' Text".
        ''' </summary>
        Public ReadOnly Property [GRID_TEXT]() As String
            Get
                Return m_oRes.m_saGridText(m_oRes.pLang)
            End Get
        End Property
    ''' <summary>
    ''' With pLang 1 this returns "Release Logic from Process". As with the others, it needs Inst to
    ''' have run first.
    ''' </summary>
    Public ReadOnly Property LOGIC_RELEASE() As String
        Get
            Return m_oRes.m_saLogicRelease(m_oRes.pLang)
        End Get
    End Property

End Class
