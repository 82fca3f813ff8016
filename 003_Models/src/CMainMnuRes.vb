Partial Public Class CMainMnuRes
    Inherits CComResBase

    ''' <summary>
    ''' Single shared instance, created lazily by Inst.
    ''' </summary>
    Private Shared m_oRes As CMainMnuRes
    ''' <summary>
    ''' Each caption pair is (Japanese, English) and is indexed by pLang. An "&amp;" before a letter
    ''' marks the menu access key. For example, "&amp;File" displays File with F underlined and
    ''' opens with Alt+F. A literal ampersand would need "&amp;&amp;".
    ''' </summary>
    Private m_saFile() As String = New String() {"ファイル(&F)", "&File"}
    ''' <summary>
    ''' The Japanese caption adds the access key as a trailing "(&amp;N)", while the English one
    ''' puts the ampersand before the first letter of the text. Both languages therefore open this
    ''' item with Alt+N.
    ''' </summary>
    Private m_saNewPrj() As String = New String() {"新規プロジェクトの作成(&N)", "&New Project"}
    ''' <summary>
    ''' pLang 0 shows "プロジェクトを開く(O)" with O underlined, and pLang 1 shows "Open Project" with O
    ''' underlined. Both use the same O key.
    ''' </summary>
    Private m_saOpenPrj() As String = New String() {"プロジェクトを開く(&O)", "&Open Project"}
    ''' <summary>
    ''' E is the access key here because "New Project" already uses N. If the English wording
    ''' changes, the ampersand must still sit before a letter that exists in the new text, or the
    ''' item loses its key.
    ''' </summary>
    Private m_saNewPrjFromPrj() As String = New String() {"既存プロジェクトを元に新規プロジェクトを作成(&E)", "New Project From &Existing Project"}
    ''' <summary>
    ''' This caption and the six after it have no ampersand, so their items have no access key in
    ''' either language. To add one, edit both entries of the pair so the two languages keep the
    ''' same key.
    ''' </summary>
    Private m_saSharedPrj() As String = New String() {"共有プロジェクト", "Shared Project"}
    Private m_saChgToSharedPrj() As String = New String() {"共有プロジェクトに変換", "Change to shared project"}
    Private m_saChgToSharedPrjNew() As String = New String() {"新規共有プロジェクト", "New Shared Project"}
    Private m_saChgToSharedPrjExisting() As String = New String() {"既存の共有プロジェクト", "Existing Shared Project"}
    Private m_saGetCurPrj() As String = New String() {"最新の情報を取得", "Get current project"}
    Private m_saReflectLocalPrjChanges() As String = New String() {"ローカルプロジェクトの変更を反映", "Reflect local project changes"}
    Private m_saCancelLocalPrjChanges() As String = New String() {"ローカルプロジェクトの変更をキャンセル", "Cancel local project changes"}
    ''' <summary>
    ''' C is the key in both languages, through the "(&amp;C)" suffix and the leading "&amp;Close".
    ''' </summary>
    Private m_saClosePrj() As String = New String() {"プロジェクトを閉じる(&C)", "&Close Project"}
    ''' <summary>
    ''' S is the key for overwriting the project file in both languages.
    ''' </summary>
    Private m_saSave() As String = New String() {"プロジェクトを上書き保存(&S)", "&Save Project"}
    ''' <summary>
    ''' This caption also marks S as its access key in both entries, the same letter as the project
    ''' save caption above it.
    ''' </summary>
    Private m_saSaveModel() As String = New String() {"モデルを保存(&S)", "&Save Model"}
    ''' <summary>
    ''' The ampersand sits before "As", not the first word, so Alt+A picks this item in English,
    ''' matching the Japanese "(&amp;A)".
    ''' </summary>
    Private m_saSaveAs() As String = New String() {"プロジェクトを別名で保存(&A)", "Save Project &As"}
    ''' <summary>
    ''' The import and export captions, with the folder, online and register-only entries, carry no
    ''' access key in either language.
    ''' </summary>
    Private m_saImportModel() As String = New String() {"モデルをインポート", "Import Model"}
    Private m_saImpFolder() As String = New String() {"フォルダから", "From Folder"}
    Private m_saImpOnline() As String = New String() {"オンライン", "Online"}
    Private m_saExportModel() As String = New String() {"モデルをエクスポート", "Export Model"}
    Private m_saRegOnly() As String = New String() {"レジスタモデルのみ", "Only Platform Register Model"}
    ''' <summary>
    ''' P is the access key, given as "(&amp;P)" in Japanese and a leading "&amp;" in English.
    ''' </summary>
    Private m_saPrint() As String = New String() {"印刷(&P)", "&Print"}
    ''' <summary>
    ''' There is no ampersand here, so the preview item has no key of its own.
    ''' </summary>
    Private m_saPrintPreview() As String = New String() {"印刷プレビュー", "Print Preview"}
    ''' <summary>
    ''' The ampersand is inside the word, so "Exit" shows x underlined and opens with Alt+X,
    ''' matching the Japanese "(&amp;X)".
    ''' </summary>
    Private m_saExit() As String = New String() {"終了(&X)", "E&xit"}
    ''' <summary>
    ''' This caption has no access key. Its getter is PRJ_CONF, whose name does not match this
    ''' field's name.
    ''' </summary>
    Private m_saPrjConfig() As String = New String() {"プロジェクト構成", "Project Configuration"}

    ''' <summary>
    ''' Captions for the Edit menu and its find and replace entries.
    ''' </summary>
    Private m_saEdit() As String = New String() {"編集(&E)", "&Edit"}
    ''' <summary>
    ''' Find, Replace and the one-word and multi-word entries are plain text with no access keys.
    ''' </summary>
    Private m_saSearch() As String = New String() {"検索", "Find"}
    Private m_saReplace() As String = New String() {"置換", "Replace"}
    Private m_saOneWord() As String = New String() {"一語", "One Word"}
    Private m_saMultiWord() As String = New String() {"複数単語", "Multi Word"}

    ''' <summary>
    ''' Captions for the View menu.
    ''' </summary>
    Private m_saView() As String = New String() {"表示(&V)", "&View"}
    ''' <summary>
    ''' The field name differs from its getter, PF_LINK, which is a function rather than a property.
    ''' </summary>
    Private m_saElmNmPfMdlLink() As String = New String() {"プラットフォームモデルリンク", "Platform Model Link"}
    ''' <summary>
    ''' The English text is "Display Model title by ID". Its getter is VIEW_TITLE_BY_ID.
    ''' </summary>
    Private m_saViewTitleById() As String = New String() {"モデルタイトルをIDで表示", "Display Model title by ID"}

    ''' <summary>
    ''' Captions for simulation, generation, platform model reset and build/load. The "-&gt;" in the
    ''' combined entries is plain text in both languages.
    ''' </summary>
    Private m_saSimulator() As String = New String() {"シミュレータ", "Simulator"}
    ''' <summary>
    ''' The simulator and generate captions have no access key, unlike the top-level menus that use
    ''' "(&amp;X)" suffixes.
    ''' </summary>
    Private m_saGen() As String = New String() {"生成", "Generate"}
    ''' <summary>
    ''' This caption is read by GEN_SRC_CODE, not by a property named after the field.
    ''' </summary>
    Private m_saCodeGenCode() As String = New String() {"ソース", "Source"}
    Private m_saGenDoc() As String = New String() {"ドキュメント生成", "Generate Documents"}
    Private m_saResetPf() As String = New String() {"プラットフォームモデルのリセット", "Reset Platform Model"}
    Private m_saEntireReset() As String = New String() {"全体のリセット", "Entire Reset"}
    ''' <summary>
    ''' The English caption here describes creating an I/F model for added elements, and it is
    ''' returned by PART_RESET. Change the text and the property separately if either needs to
    ''' change.
    ''' </summary>
    Private m_saPartReset() As String = New String() {"追加分のみ作成", "Create I/F Model for added element"}
    ''' <summary>
    ''' The spaces around the slash are part of the caption in both languages and are shown as
    ''' written.
    ''' </summary>
    Private m_saBldLd() As String = New String() {"ビルド / ロード", "Build / Load"}
    Private m_saBld() As String = New String() {"ビルド", "Build"}
    Private m_saLd() As String = New String() {"ロード", "Load"}
    Private m_saGenAndBld() As String = New String() {"生成 -> ビルド", "Generate -> Build"}
    Private m_saGenBldLd() As String = New String() {"生成 -> ビルド -> ロード", "Generate -> Build -> Load"}

    ''' <summary>
    ''' Captions for the Tools menu.
    ''' </summary>
    Private m_saTool() As String = New String() {"ツール(&T)", "&Tools"}
    ''' <summary>
    ''' The ampersand sits before "o", so Alt+O opens this item in English, matching the Japanese
    ''' "(&amp;O)".
    ''' </summary>
    Private m_saConf() As String = New String() {"環境設定(&O)", "C&onfiguration"}

    ''' <summary>
    ''' Captions for the Window menu and its arrange commands.
    ''' </summary>
    Private m_saWindow() As String = New String() {"ウィンドウ(&W)", "&Window"}
    ''' <summary>
    ''' The window arrange captions and Close All carry no access keys.
    ''' </summary>
    Private m_saCascadeWindow() As String = New String() {"重ねて表示", "Cascade Windows"}
    Private m_saTileHorizontal() As String = New String() {"上下に並べて表示", "Tile Horizontal"}
    Private m_saTileVertical() As String = New String() {"左右に並べて表示", "Tile Vertical"}
    Private m_saCloseAll() As String = New String() {"全てのウィンドウを閉じる", "Close All"}

    ''' <summary>
    ''' Captions for the Help menu.
    ''' </summary>
    Private m_saHelp() As String = New String() {"ヘルプ(&H)", "&Help"}
    ''' <summary>
    ''' Only the top-level Help caption has an access key. Version, website, online help and version
    ''' check items have none.
    ''' </summary>
    Private m_saVerInfo() As String = New String() {"バージョン情報", "Version Information"}
    Private m_saWebsite() As String = New String() {"ウェブサイト", "Website"}
    Private m_saHelpOnline() As String = New String() {"オンラインヘルプ", "Online Help"}
    Private m_saHelpChkNew() As String = New String() {"最新バージョンチェック", "Check latest version"}


    ''' <summary>
    ''' Unlike the other two resource classes, this one creates the instance here instead of in an
    ''' InitRes method. The first access also runs Init, so Init has finished before any caption is
    ''' read.
    ''' </summary>
    Public Shared ReadOnly Property Inst() As CMainMnuRes
        Get
            ' The instance is built only when m_oRes is Nothing, so Init runs once for the shared
            ' object. Later calls skip straight to the return.
            If IsNothing(m_oRes) Then
                m_oRes = New CMainMnuRes()
                ' m_oRes is assigned before Init is called, so any code reached from Init that
                ' reads Inst gets this same object instead of creating a second one.
                m_oRes.Init()
            End If

            ' Every call after the first returns the same cached object, so all callers share one
            ' pLang value.
            Return m_oRes
        End Get
    End Property


    ''' <summary>ファイル(&F)</summary>
    Public ReadOnly Property FILE() As String
        Get
            ' Every property in this class reads the shared m_oRes, not Me, so an instance
            ' obtained through Inst always has the field set. If pLang falls outside 0 to 1, each
            ' getter throws IndexOutOfRangeException, because every table has exactly two entries.
            Return m_oRes.m_saFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>新規プロジェクトの作成(&N)</summary>
    Public ReadOnly Property NEW_PROJECT() As String
        Get
            ' Index 0 selects the Japanese entry and index 1 the English one. With pLang = 1 this
            ' returns "&New Project", and the menu shows New Project with N underlined.
            Return m_oRes.m_saNewPrj(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>プロジェクトを開く(&O)</summary>
    Public ReadOnly Property OPEN_PROJECT() As String
        Get
            ' The returned string keeps its ampersand. The access key is applied only where the
            ' menu control renders the text.
            Return m_oRes.m_saOpenPrj(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>既存プロジェクトを元に新規プロジェクトを作成(&E)</summary>
    Public ReadOnly Property NEW_PRJ_FROM_PRJ() As String
        Get
            ' The result is the long Japanese caption or "New Project From &Existing Project",
            ' with E as the key.
            Return m_oRes.m_saNewPrjFromPrj(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>共有プロジェクト</summary>
    Public ReadOnly Property SHARED_PRJ() As String
        Get
            ' This returns caption text only. Nothing in this class tracks whether a project is
            ' shared.
            Return m_oRes.m_saSharedPrj(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>共有プロジェクトに変換</summary>
    Public ReadOnly Property CHG_TO_SHARED_PRJ() As String
        Get
            Return m_oRes.m_saChgToSharedPrj(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>新規共有プロジェクト</summary>
    Public ReadOnly Property CHG_TO_SHARED_PRJ_NEW() As String
        Get
            Return m_oRes.m_saChgToSharedPrjNew(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>既存の共有プロジェクト</summary>
    Public ReadOnly Property CHG_TO_SHARED_PRJ_EXISTING() As String
        Get
            Return m_oRes.m_saChgToSharedPrjExisting(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>最新の情報を取得</summary>
    Public ReadOnly Property GET_CUR_PRJ() As String
        Get
            Return m_oRes.m_saGetCurPrj(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ローカルプロジェクトの変更を反映</summary>
    Public ReadOnly Property REFLECT_LOCAL_PRJ_CHANGES() As String
        Get
            Return m_oRes.m_saReflectLocalPrjChanges(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ローカルプロジェクトの変更をキャンセル</summary>
    Public ReadOnly Property CANCEL_LOCAL_PRJ_CHANGES() As String
        Get
            Return m_oRes.m_saCancelLocalPrjChanges(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>プロジェクトを閉じる(&C)</summary>
    Public ReadOnly Property CLOSE_PROJECT() As String
        Get
            ' With pLang = 0 this returns "プロジェクトを閉じる(&C)", which is shown as "プロジェクトを閉じる(C)" with
            ' C underlined.
            Return m_oRes.m_saClosePrj(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>プロジェクトを上書き保存(&S)</summary>
    Public ReadOnly Property [SAVE]() As String
        Get
            ' The brackets only escape the identifier, so callers still write SAVE.
            Return m_oRes.m_saSave(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>モデルを保存(&S)</summary>
    Public ReadOnly Property SAVE_MODEL() As String
        Get
            ' This returns a caption with the same S key as SAVE, so both getters hand back
            ' strings marked for Alt+S.
            Return m_oRes.m_saSaveModel(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>プロジェクトを別名で保存(&A)</summary>
    Public ReadOnly Property SAVE_AS() As String
        Get
            ' With pLang = 1 the result is "Save Project &As", where A is the key.
            Return m_oRes.m_saSaveAs(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>モデルをインポート</summary>
    Public ReadOnly Property IMPORT_MODEL() As String
        Get
            Return m_oRes.m_saImportModel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>フォルダから</summary>
    Public ReadOnly Property IMP_FOLDER() As String
        Get
            Return m_oRes.m_saImpFolder(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>オンライン</summary>
    Public ReadOnly Property IMP_ONLINE() As String
        Get
            Return m_oRes.m_saImpOnline(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>モデルをエクスポート</summary>
    Public ReadOnly Property EXPORT_MODEL() As String
        Get
            Return m_oRes.m_saExportModel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>レジスタモデルのみ</summary>
    Public ReadOnly Property REG_ONLY() As String
        Get
            Return m_oRes.m_saRegOnly(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>印刷(&P)</summary>
    Public ReadOnly Property [PRINT]() As String
        Get
            ' The brackets only escape the name, as with SAVE. The value comes from m_saPrint.
            Return m_oRes.m_saPrint(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>印刷プレビュー</summary>
    Public ReadOnly Property PRINT_PREVIEW() As String
        Get
            Return m_oRes.m_saPrintPreview(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>終了(X)</summary>
    Public ReadOnly Property EXIT_AP() As String
        Get
            ' The summary above shows no ampersand, but m_saExit does, so the returned string
            ' carries the X access key in both languages.
            Return m_oRes.m_saExit(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>プロジェクト構成</summary>
    Public ReadOnly Property PRJ_CONF() As String
        Get
            ' The property name PRJ_CONF and the field m_saPrjConfig differ, so searching for one
            ' will not find the other.
            Return m_oRes.m_saPrjConfig(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>編集(&E)</summary>
    Public ReadOnly Property EDIT() As String
        Get
            Return m_oRes.m_saEdit(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>検索</summary>
    Public ReadOnly Property SEARCH() As String
        Get
            Return m_oRes.m_saSearch(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>置換</summary>
    Public ReadOnly Property REPLACE() As String
        Get
            Return m_oRes.m_saReplace(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>一語</summary>
    Public ReadOnly Property ONE_WORD() As String
        Get
            Return m_oRes.m_saOneWord(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>複数単語</summary>
    Public ReadOnly Property MULTI_WORD() As String
        Get
            Return m_oRes.m_saMultiWord(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>表示(&V)</summary>
    Public ReadOnly Property VIEW() As String
        Get
            Return m_oRes.m_saView(m_oRes.pLang)
        End Get
    End Property
    ''' <summary>プラットフォームモデルリンク</summary>
    Public Function PF_LINK() As String
        ' Declared as a function, unlike the neighbouring captions, so callers invoke it as
        ' PF_LINK(). It reads m_saElmNmPfMdlLink.
        Return m_oRes.m_saElmNmPfMdlLink(m_oRes.pLang)
    End Function

    ''' <summary>モデルタイトルをIDで表示</summary>
    Public ReadOnly Property VIEW_TITLE_BY_ID() As String
        Get
            Return m_oRes.m_saViewTitleById(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>シミュレータ</summary>
    Public ReadOnly Property SIMULATOR() As String
        Get
            Return m_oRes.m_saSimulator(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>生成</summary>
    Public ReadOnly Property GEN() As String
        Get
            Return m_oRes.m_saGen(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ソース</summary>
    Public ReadOnly Property GEN_SRC_CODE() As String
        Get
            ' The property is named GEN_SRC_CODE but reads m_saCodeGenCode. With pLang = 1 it
            ' returns "Source".
            Return m_oRes.m_saCodeGenCode(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ドキュメント生成</summary>
    Public ReadOnly Property GEN_DOC() As String
        Get
            Return m_oRes.m_saGenDoc(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>プラットフォームモデルのリセット</summary>
    Public ReadOnly Property RESET_PF() As String
        Get
            Return m_oRes.m_saResetPf(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>全体のリセット</summary>
    Public ReadOnly Property ENTIRE_RESET() As String
        Get
            Return m_oRes.m_saEntireReset(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>追加分のみ作成</summary>
    Public ReadOnly Property PART_RESET() As String
        Get
            ' Despite the reset name, with pLang = 1 this returns "Create I/F Model for added
            ' element", taken from m_saPartReset.
            Return m_oRes.m_saPartReset(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ビルド / ロード</summary>
    Public ReadOnly Property BLD_LD() As String
        Get
            Return m_oRes.m_saBldLd(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ビルド</summary>
    Public ReadOnly Property BLD() As String
        Get
            Return m_oRes.m_saBld(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ロード</summary>
    Public ReadOnly Property LD() As String
        Get
            Return m_oRes.m_saLd(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>生成 -> ビルド</summary>
    Public ReadOnly Property GEN_AND_BLD() As String
        Get
            Return m_oRes.m_saGenAndBld(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>生成 -> ビルド -> ロード</summary>
    Public ReadOnly Property GEN_BLD_LD() As String
        Get
            ' This returns the three-step caption with its literal arrows. Callers that need the
            ' steps separately use GEN, BLD and LD.
            Return m_oRes.m_saGenBldLd(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ツール(&T)</summary>
    Public ReadOnly Property TOOL() As String
        Get
            Return m_oRes.m_saTool(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>環境設定(&O)</summary>
    Public ReadOnly Property CONF() As String
        Get
            ' With pLang = 1 this returns "C&onfiguration", shown as Configuration with o
            ' underlined.
            Return m_oRes.m_saConf(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ウィンドウ(&W)</summary>
    Public ReadOnly Property WINDOW() As String
        Get
            Return m_oRes.m_saWindow(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>重ねて表示</summary>
    Public ReadOnly Property [CASCADE_WINDOW]() As String
        Get
            ' The brackets here and on the window and help getters below only escape the names.
            ' Callers use the plain names.
            Return m_oRes.m_saCascadeWindow(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>上下に並べて表示</summary>
    Public ReadOnly Property [TILE_HORIZONTAL]() As String
        Get
            Return m_oRes.m_saTileHorizontal(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>左右に並べて表示</summary>
    Public ReadOnly Property [TILE_VERTICAL]() As String
        Get
            Return m_oRes.m_saTileVertical(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>全てのウィンドウを閉じる</summary>
    Public ReadOnly Property [CLOSE_ALL]() As String
        Get
            Return m_oRes.m_saCloseAll(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ヘルプ(&H)</summary>
    Public ReadOnly Property HELP() As String
        Get
            ' With pLang = 0 this returns "ヘルプ(&H)". Both languages open the Help menu with Alt+H.
            Return m_oRes.m_saHelp(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>バージョン情報</summary>
    Public ReadOnly Property [VER_INFO]() As String
        Get
            Return m_oRes.m_saVerInfo(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>ウェブサイト</summary>
    Public ReadOnly Property [WEBSITE]() As String
        Get
            Return m_oRes.m_saWebsite(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>オンラインヘルプ</summary>
    Public ReadOnly Property [HELP_ONLINE]() As String
        Get
            Return m_oRes.m_saHelpOnline(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>最新バージョンチェック</summary>
    Public ReadOnly Property [HELP_CHK_NEW]() As String
        Get
            ' This is the last caption getter. Like every other getter, it depends on pLang being
            ' 0 or 1 when it is called.
            Return m_oRes.m_saHelpChkNew(m_oRes.pLang)
        End Get
    End Property
End Class
