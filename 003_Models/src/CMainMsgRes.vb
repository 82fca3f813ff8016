Imports Models.Mdl

''' <summary>
''' メイン画面固有のメッセージリソースを格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class CMainMsgRes
    Inherits CComResBase

    ''' <summary>
    ''' The single shared instance read by every property below. It stays Nothing until InitRes
    ''' runs, so reading any message before InitRes throws NullReferenceException.
    ''' </summary>
    Private Shared m_oRes As CMainMsgRes

    '○文字列リソース定義

    '   ソースコード生成の入力で、プロジェクトディレクトリが未設定の場合のメッセージ
    Private m_saSpecifyPrjDir As String() = _
        {   "プロジェクトを配置するフォルダを指定してください。", _
            "Specify project folder." _
        }
    ''' <summary>
    ''' Every property here follows the same pattern. Index 0 of the array is the Japanese text,
    ''' index 1 is the English text, and pLang from CComResBase picks between them. A new language
    ''' needs an entry in the same position in every array of this class. Otherwise the lookup runs
    ''' past the end and throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared ReadOnly Property SPECIFY_PRJ_DIR() As String
        Get
            ' pLang is read again on every call, so a change of language shows on the next read
            ' without rebuilding the instance.
            Return m_oRes.m_saSpecifyPrjDir(m_oRes.pLang)
        End Get
    End Property

    '   指定フォルダに別のプロジェクトがあった場合のメッセージ
    Private m_saOtherPrjExists As String() = _
        {   "このフォルダには別のプロジェクトが存在します。" & vbCrLf & "別のフォルダを指定してください。", _
            "There are other projects in this folder." & vbCrLf & " Specify another folder." _
        }
    ''' <summary>
    ''' Shared, so callers read CMainMsgRes.OTHER_PRJ_EXISTS without holding an instance. The vbCrLf
    ''' inside each element makes a dialog show the message on two lines, in either language.
    ''' </summary>
    Public Shared ReadOnly Property OTHER_PRJ_EXISTS() As String
        Get
            ' A Shared getter has no Me, so it reaches the private instance array through m_oRes
            ' and then indexes it by that instance's pLang. Every getter in this class repeats
            ' this same two-step lookup.
            Return m_oRes.m_saOtherPrjExists(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The field names (m_saCodeGen*) differ from the property names (GEN_SRC_*), so a search by
    ''' one name will not find the other.
    ''' </summary>
    Private m_saCodeGenSuccess As String() = _
        {   "ソースコード生成が完了しました。", _
            "Source code has been generated." _
        }
    ''' <summary>
    ''' This is the success text for source code generation. GEN_SRC_FAIL and GEN_SRC_ERR below give
    ''' the two failing outcomes, and GEN_SRC further down is the progress text shown while
    ''' generation runs.
    ''' </summary>
    Public Shared ReadOnly Property GEN_SRC_SUCCESS() As String
        Get
            Return m_oRes.m_saCodeGenSuccess(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' This reports that generation itself failed. m_saCodeGenErr just below reports errors found
    ''' in the models, so the two texts let the user tell a failed run apart from a problem in the
    ''' models.
    ''' </summary>
    Private m_saCodeGenFail As String() = _
        {   "ソースコード生成に失敗しました。", _
            "Failed to generate source code." _
        }
    Public Shared ReadOnly Property GEN_SRC_FAIL() As String
        Get
            Return m_oRes.m_saCodeGenFail(m_oRes.pLang)
        End Get
    End Property

    Private m_saCodeGenErr As String() = _
        {   "モデルにエラーがあります。", _
            "There are some errors in models." _
        }
    ''' <summary>
    ''' Returns the text of m_saCodeGenErr, which says the models contain errors. The property name
    ''' does not mention models, so check the field text before reusing this message somewhere else.
    ''' </summary>
    Public Shared ReadOnly Property GEN_SRC_ERR() As String
        Get
            Return m_oRes.m_saCodeGenErr(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Progress text for an import while it runs, with no placeholder. IMPORT_FAIL below and
    ''' INVALID_EXPORT_FILE further down are the texts for an import that does not succeed.
    ''' </summary>
    Private m_saImportingModel As String() = _
        {   "モデルをインポートしています．．．", _
            "Importing Model..." _
        }
    Public Shared ReadOnly Property IMPORTING_MODEL() As String
        Get
            Return m_oRes.m_saImportingModel(m_oRes.pLang)
        End Get
    End Property

    Private m_saImportFail As String() = _
        {   "モデルのインポートに失敗しました。", _
            "Model import has been failed." _
        }
    Public Shared ReadOnly Property IMPORT_FAIL() As String
        Get
            Return m_oRes.m_saImportFail(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Export has both a success text and a failure text here. Import has only the progress text
    ''' above and the failure texts IMPORT_FAIL and INVALID_EXPORT_FILE.
    ''' </summary>
    Private m_saExportSuccess As String() = _
        {   "モデルをエクスポートしました。", _
            "Model export has been done." _
        }
    Public Shared ReadOnly Property EXPORT_SUCCESS() As String
        Get
            Return m_oRes.m_saExportSuccess(m_oRes.pLang)
        End Get
    End Property

    Private m_saExportFail As String() = _
        {   "モデルのエクスポートに失敗しました。", _
            "Model export has been failed." _
        }
    Public Shared ReadOnly Property EXPORT_FAIL() As String
        Get
            Return m_oRes.m_saExportFail(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' This asks whether to recreate the Platform I/F model. It is separate from the platform model
    ''' reset texts RESET_PF_Q, RESET_PF and RESET_PF2 further down, and unlike them it says nothing
    ''' about relinking.
    ''' </summary>
    Private m_saResetPfIf As String() = _
        {   "プラットフォームI/Fモデルを再作成しますか?", _
            "Would you like to reset Platform I/F Model?" _
        }
    Public Shared ReadOnly Property RESET_PFIF() As String
        Get
            Return m_oRes.m_saResetPfIf(m_oRes.pLang)
        End Get
    End Property

    Private m_saMakeFeatureFail As String() = _
        {   "機能モデルの作成に失敗しました。", _
            "Feature Model Making has been failed." _
        }
    Public Shared ReadOnly Property MAKE_FEATURE_FAIL() As String
        Get
            Return m_oRes.m_saMakeFeatureFail(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The build and load completion texts say only that the command ended, not whether it
    ''' succeeded. CMD_FAILED, CMD_NONE and WORK_DIR_NOT_EXIST hold the texts for a command that
    ''' failed, is not set, or has no working directory.
    ''' </summary>
    Private m_saBuildCmdFinished As String() = _
        {   "ビルドコマンドが終了しました。", _
            "Build command has been finished." _
        }
    Public Shared ReadOnly Property BUILD_CMD_FINISHED() As String
        Get
            Return m_oRes.m_saBuildCmdFinished(m_oRes.pLang)
        End Get
    End Property

    Private m_saLoadCmdFinished As String() = _
        {   "ロードコマンドが終了しました。", _
            "Load command has been finished." _
        }
    Public Shared ReadOnly Property LOAD_CMD_FINISHED() As String
        Get
            Return m_oRes.m_saLoadCmdFinished(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Asks the user to reinstall because the configuration file is missing. BAD_INSTALL near the
    ''' end is the other install message, and its English form adds that work cannot continue.
    ''' </summary>
    Private m_saNoConfFile As String() = _
        {   "構成ファイルが見つかりません。再インストールしてください。", _
            "No configuration file! Install again!" _
        }
    Public Shared ReadOnly Property NO_CONF_FILE() As String
        Get
            Return m_oRes.m_saNoConfFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' A question offering to download the help file. HELP_DIR_NAVI next says where the downloaded
    ''' file must be placed, so the two texts read as a pair.
    ''' </summary>
    Private m_saNoHelpNavi As String() = _
        {   "ヘルプファイルがありません。ダウンロードしますか？", _
            "No help file. Will you download it?" _
        }
    Public Shared ReadOnly Property NO_HELP_NAVI() As String
        Get
            Return m_oRes.m_saNoHelpNavi(m_oRes.pLang)
        End Get
    End Property

    Private m_saHelpDirNavi As String() = _
        {   "ダウンロードしたヘルプファイルは、インストールフォルダ配下に配置してください。", _
            "Move downloaded help file to installed folder." _
        }
    Public Shared ReadOnly Property HELP_DIR_NAVI() As String
        Get
            Return m_oRes.m_saHelpDirNavi(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' This text says the chosen file is not a valid export file. IMPORT_FAIL above is the general
    ''' import failure, so keep the wording of the two distinct.
    ''' </summary>
    Private m_saInvalidExportFile As String() = _
        {   "不正なエクスポートファイルです。インポートできません。", _
            "Invalid exported file! Could not import." _
        }
    Public Shared ReadOnly Property INVALID_EXPORT_FILE() As String
        Get
            Return m_oRes.m_saInvalidExportFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Failure text for reading a project. LOAD_PRJ further down is the progress text for loading a
    ''' project.
    ''' </summary>
    Private m_saFailedToReadPrj As String() = _
        {   "プロジェクトの読込に失敗しました。", _
            "Failed to read project file." _
        }
    Public Shared ReadOnly Property FAILED_TO_READ_PRJ() As String
        Get
            Return m_oRes.m_saFailedToReadPrj(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Inside each element the pieces are joined with &amp; and vbCrLf, so the array keeps exactly
    ''' two entries. A comma in place of one &amp; would make the second Japanese line index 1, and
    ''' English users would be shown it.
    ''' </summary>
    Private m_saResetPfQ As String() = _
        {   "プラットフォームモデルをリセットすると、" & vbCrLf & _
            "外部データのシンボル、タスクのタイミングの再設定が必要になります。" & vbCrLf & _
            "継続しますか？", _
            "If platform model is reset," & vbCrLf & _
            "Symbol of external data and timing of task need to link again." & vbCrLf & _
            "Will you continue?" _
        }
    ''' <summary>
    ''' This is the question asked before the reset. RESET_PF announces the reset, and RESET_PF2
    ''' reports that it has been done. All three tell the user to relink the external data symbols
    ''' and task timings.
    ''' </summary>
    Public Shared ReadOnly Property RESET_PF_Q() As String
        Get
            ' Returns both of a language's lines as one string with vbCrLf breaks, so a message
            ' box shows three lines. The English text breaks after "reset," and after "again.".
            Return m_oRes.m_saResetPfQ(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Same layout as m_saResetPfQ. Each language's two lines are one element joined with vbCrLf,
    ''' so index 1 still holds the whole English text.
    ''' </summary>
    Private m_saResetPf As String() = _
        {   "プラットフォームモデルをリセットします。" & vbCrLf & _
            "外部データのシンボル、タスクのタイミングの再設定を行ってください。", _
            "Platform model will be reset." & vbCrLf & _
            "It is necessary to link symbol of external data and timing of task again." _
        }
    Public Shared ReadOnly Property RESET_PF() As String
        Get
            Return m_oRes.m_saResetPf(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The past-tense form of m_saResetPf. Only the first line differs and the relinking sentence
    ''' is identical in both languages, so a change to that sentence has to be made in both fields.
    ''' </summary>
    Private m_saResetPf2 As String() = _
        {   "プラットフォームモデルをリセットしましたので" & vbCrLf & _
            "外部データのシンボル、タスクのタイミングの再設定を行ってください。", _
            "Platform model has been reset." & vbCrLf & _
            "It is necessary to link symbol of external data and timing of task again." _
        }
    Public Shared ReadOnly Property RESET_PF2() As String
        Get
            Return m_oRes.m_saResetPf2(m_oRes.pLang)
        End Get
    End Property

    Private m_saModelChanged As String() = _
        {   "モデルが更新されています。保存しますか。", _
            "Model has been updated. Would you like to save it?" _
        }
    Public Shared ReadOnly Property MODEL_CHANGED() As String
        Get
            Return m_oRes.m_saModelChanged(m_oRes.pLang)
        End Get
    End Property

    Private m_saCmdFailed As String() = _
        {   "コマンドの実行に失敗しました。:@1", _
            "Failed to exec command.:@1" _
        }
    Public Shared ReadOnly Property CMD_FAILED() As String
        Get
            Return m_oRes.m_saCmdFailed(m_oRes.pLang)
        End Get
    End Property

    Private m_saCmdNone As String() = _
        {   "コマンドが設定されていません。", _
            "No exec command." _
        }
    Public Shared ReadOnly Property CMD_NONE() As String
        Get
            Return m_oRes.m_saCmdNone(m_oRes.pLang)
        End Get
    End Property

    Private m_saWorkDirNotExist As String() = _
        {   "作業ディレクトリが存在しません。", _
            "Working directry does not exist." _
        }
    Public Shared ReadOnly Property WORK_DIR_NOT_EXIST() As String
        Get
            Return m_oRes.m_saWorkDirNotExist(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' This text and CONF_CHG_TO_GAINER differ only in the platform name. Keep the rest of the
    ''' wording in step when editing either one.
    ''' </summary>
    Private m_saConfChgToArduino As String() = _
        {   "プラットフォームをArduinoで実行する場合、生成フォルダとエンコーディングの変更が必要です。変更しますか？", _
            "If platform is Arduino, it is necessary to change output folder and encoding. Will you change?" _
        }
    Public Shared ReadOnly Property CONF_CHG_TO_ARDUINO() As String
        Get
            Return m_oRes.m_saConfChgToArduino(m_oRes.pLang)
        End Get
    End Property

    Private m_saConfChgToGainer As String() = _
        {   "プラットフォームをGainerで実行する場合、生成フォルダとエンコーディングの変更が必要です。変更しますか？", _
            "If platform is Gainer, it is necessary to change output folder and encoding. Will you change?" _
        }
    Public Shared ReadOnly Property CONF_CHG_TO_GAINER() As String
        Get
            Return m_oRes.m_saConfChgToGainer(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' OLD_MDL warns that a loaded model will be converted and suggests a backup first. TOO_OLD_MDL
    ''' below covers a model too old to convert and points the user to an older version of the
    ''' product.
    ''' </summary>
    Private m_saOldMdl As String() = _
        {   "読み込んだモデルは旧形式のためコンバートされます。旧形式が必要な場合は保存前にバックアップを取ってください。", _
            "Loaded model is old version and it will be converted. If the old version is needed, backup this model and project folder." _
        }
    Public Shared ReadOnly Property OLD_MDL() As String
        Get
            Return m_oRes.m_saOldMdl(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' This initializer has no "_" continuations. Implicit line continuation after "{" and "," and
    ''' before "}" allows that, so both styles in this file build the same array.
    ''' </summary>
    Private m_saTooOldMdl As String() =
        {   "読み込んだモデルは旧形式でコンバート不可のバージョンです。以前のバージョンの製品で使用してください。",
            "Loaded model is too old to be converted. Load by the old version product."
        }
    Public Shared ReadOnly Property TOO_OLD_MDL() As String
        Get
            Return m_oRes.m_saTooOldMdl(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The product name appears as EXCEL in the Japanese text and as Excel in the English text.
    ''' Match the spelling per language if the wording is edited.
    ''' </summary>
    Private m_saNeedToInstallExcel As String() = _
        {   "この機能を使用するには、Microsoft EXCEL をインストールする必要があります。", _
            "It is necessary to install the Microsoft Excel to use this function." _
        }
    Public Shared ReadOnly Property NEED_TO_INSTALL_EXCEL() As String
        Get
            Return m_oRes.m_saNeedToInstallExcel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Document generation has a progress text (GEN_DOC), this finished text, a failure text, a
    ''' path prompt (SPECIFY_DOC_PATH) and a template failure text (EXCEL_TMPL_FAILED).
    ''' </summary>
    Private m_saGenDocFinished As String() = _
        {   "ドキュメント生成が終了しました。", _
            "Generate document has been finished." _
        }
    Public Shared ReadOnly Property GEN_DOC_FINISHED() As String
        Get
            Return m_oRes.m_saGenDocFinished(m_oRes.pLang)
        End Get
    End Property

    Private m_saGenDocFail As String() = _
        {   "ドキュメント生成に失敗しました。", _
            "Failed to generate document." _
        }
    Public Shared ReadOnly Property GEN_DOC_FAIL() As String
        Get
            Return m_oRes.m_saGenDocFail(m_oRes.pLang)
        End Get
    End Property

    Private m_saSpecifyDocPath As String() = _
        {   "作成するドキュメントのパスを入力してください", _
            "Input document path to save." _
        }
    Public Shared ReadOnly Property SPECIFY_DOC_PATH() As String
        Get
            Return m_oRes.m_saSpecifyDocPath(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The field name shortens Excel to Exl while the property is EXCEL_TMPL_FAILED. Like
    ''' m_saTooOldMdl, this initializer relies on implicit line continuation.
    ''' </summary>
    Private m_saExlTmplFail As String() =
        {   "テンプレートファイルの取得に失敗しました。",
            "Failed to get template file."
        }
    Public Shared ReadOnly Property EXCEL_TMPL_FAILED() As String
        Get
            Return m_oRes.m_saExlTmplFail(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The English element ends with a space after the full stop. That space is part of the
    ''' returned string, so any concatenation or comparison with this text includes it.
    ''' </summary>
    Private m_saFailedToOutputFile As String() = _
        {   "ファイルの出力に失敗しました。", _
            "Failed to output file. " _
        }
    Public Shared ReadOnly Property FAILED_TO_OUTPUT_FILE() As String
        Get
            Return m_oRes.m_saFailedToOutputFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Description text for the project wizard. Its English element also ends with a trailing space
    ''' that is returned as part of the string.
    ''' </summary>
    Private m_saPrjWizDscn As String() = _
        {   "プロジェクトフォルダを指定し、作成方法を選択してください。", _
            "Specify project folder and select the way of making project. " _
        }
    Public Shared ReadOnly Property PRJ_WIZ_DSCN() As String
        Get
            Return m_oRes.m_saPrjWizDscn(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The deeper indentation of this initializer changes nothing. The array still has the Japanese
    ''' text at index 0 and the English text at index 1.
    ''' </summary>
    Private m_saSpecifyPfMdlPath As String() = _
            {   "インポートするプラットフォームモデルのXMLファイルのパスを入力してください", _
                "Input Platfrom Model XML file path to import." _
            }
    Public Shared ReadOnly Property SPECIFY_PF_MDL_PATH() As String
        Get
            Return m_oRes.m_saSpecifyPfMdlPath(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Explains what is left out of the generated output when the wizard option is unchecked. The
    ''' English element again carries a trailing space.
    ''' </summary>
    Private m_saPrjWizFrameworkDscn As String() = _
        {   "このチェックをはずすと、main関数などの実行用のフレームワークコードが出力されません。", _
            "If this is unchecked, the framework code like main function is not generated. " _
        }
    Public Shared ReadOnly Property PRJ_WIZ_FRAMEWORK_DSCN() As String
        Get
            Return m_oRes.m_saPrjWizFrameworkDscn(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' INIT_APP, LOAD_PRJ, STORE_PRJ, GEN_SRC and GEN_DOC are progress texts without placeholders.
    ''' Their Japanese forms end with no punctuation, while the English forms end with "...".
    ''' </summary>
    Private m_saInitApp As String() = _
        {   "アプリケーションを初期化しています", _
            "Initializing application..." _
        }
    Public Shared ReadOnly Property INIT_APP() As String
        Get
            Return m_oRes.m_saInitApp(m_oRes.pLang)
        End Get
    End Property

    Private m_saLoadPrj As String() = _
        {   "プロジェクトをロードしています", _
            "Loading project..." _
        }
    Public Shared ReadOnly Property LOAD_PRJ() As String
        Get
            Return m_oRes.m_saLoadPrj(m_oRes.pLang)
        End Get
    End Property

    Private m_saStorePrj As String() = _
        {   "プロジェクトを出力しています", _
            "Storing project..." _
        }
    Public Shared ReadOnly Property STORE_PRJ() As String
        Get
            Return m_oRes.m_saStorePrj(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' The field m_saCodeGen is easy to confuse with m_saCodeGenSuccess, m_saCodeGenFail and
    ''' m_saCodeGenErr above. GEN_SRC reads only this one, the progress text.
    ''' </summary>
    Private m_saCodeGen As String() = _
        {   "ソースコードを生成しています", _
            "Generating sorce code..." _
        }
    Public Shared ReadOnly Property GEN_SRC() As String
        Get
            Return m_oRes.m_saCodeGen(m_oRes.pLang)
        End Get
    End Property

    Private m_saGenDoc As String() = _
        {   "ドキュメントを生成しています", _
            "Generating documents..." _
        }
    Public Shared ReadOnly Property GEN_DOC() As String
        Get
            Return m_oRes.m_saGenDoc(m_oRes.pLang)
        End Get
    End Property

    Private m_saExecCmd As String() =
        {   "コマンドを実行しています：@1",
            "Executing command: @1"
        }
    Public Shared ReadOnly Property EXEC_CMD() As String
        Get
            Return m_oRes.m_saExecCmd(m_oRes.pLang)
        End Get
    End Property

    Private m_saNoDiff As String() = _
        {   "差分は検出されせんでした。", _
            "No difference between two models." _
        }
    Public Shared ReadOnly Property NO_DIFF() As String
        Get
            Return m_oRes.m_saNoDiff(m_oRes.pLang)
        End Get
    End Property

    Private m_saDiffCount As String() = _
        {   "@1件差分を検出しました。", _
            "@1 difference are found." _
        }
    Public Shared ReadOnly Property DIFF_COUNT() As String
        Get
            Return m_oRes.m_saDiffCount(m_oRes.pLang)
        End Get
    End Property

    Private m_saNoHit As String() = _
        {   "該当の文字列が見つかりませんでした。", _
            "No target string." _
        }
    Public Shared ReadOnly Property NO_HIT() As String
        Get
            Return m_oRes.m_saNoHit(m_oRes.pLang)
        End Get
    End Property

    Private m_saHitCount As String() = _
        {   "@1件ヒットしました。", _
            "@1 data are found." _
        }
    Public Shared ReadOnly Property HIT_COUNT() As String
        Get
            Return m_oRes.m_saHitCount(m_oRes.pLang)
        End Get
    End Property

    Private m_saReplaceDone As String() = _
        {   "@1件の置換処理を実行しました。", _
            "@1 data have been Replaced." _
        }
    Public Shared ReadOnly Property REPLACE_DONE() As String
        Get
            Return m_oRes.m_saReplaceDone(m_oRes.pLang)
        End Get
    End Property

    Private m_saBrokenModel As String() = _
        {   "モデルが破損しています。正常に動作しない場合があります。", _
            "Model is broken. Unexpected behavior may occur." _
        }
    Public Shared ReadOnly Property BROKEN_MODEL() As String
        Get
            Return m_oRes.m_saBrokenModel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Licence messages: a missing file, a wrong file or key, failed and successful certification.
    ''' CERT_FORM_TITLE and CERT_KEY_INPUT_MSG further down are the texts of the key entry form.
    ''' </summary>
    Private m_saNoLicenseFile As String() = _
        {   "ライセンスファイルがありません。", _
            "No License File." _
        }
    Public Shared ReadOnly Property NO_LICENSE_FILE() As String
        Get
            Return m_oRes.m_saNoLicenseFile(m_oRes.pLang)
        End Get
    End Property

    Private m_saBadLicense As String() = _
        {   "ライセンスファイル、またはライセンスキーが正しくありません。", _
            "License file or license key is not correct." _
        }
    Public Shared ReadOnly Property BAD_LICENSE() As String
        Get
            Return m_oRes.m_saBadLicense(m_oRes.pLang)
        End Get
    End Property

    Private m_saCannotCertify As String() = _
        {   "認証できませんでした。", _
            "Could not certify!" _
        }
    Public Shared ReadOnly Property CANNOT_CERTIFY() As String
        Get
            Return m_oRes.m_saCannotCertify(m_oRes.pLang)
        End Get
    End Property

    Private m_saCertified As String() = _
        {   "認証されました。", _
            "Certified!" _
        }
    Public Shared ReadOnly Property CERTIFIED() As String
        Get
            Return m_oRes.m_saCertified(m_oRes.pLang)
        End Get
    End Property

    Private m_saBadInstall As String() = _
        {   "インストールが正しく行われていません。", _
            "Bad install! Can not continue." _
        }
    Public Shared ReadOnly Property BAD_INSTALL() As String
        Get
            Return m_oRes.m_saBadInstall(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Title and prompt of the licence key form. The results of the key check are reported by
    ''' CERTIFIED, CANNOT_CERTIFY and BAD_LICENSE above.
    ''' </summary>
    Private m_saCertFormTitle As String() = _
        {   "ライセンスキー入力", _
            "License key input." _
        }
    Public Shared ReadOnly Property CERT_FORM_TITLE() As String
        Get
            Return m_oRes.m_saCertFormTitle(m_oRes.pLang)
        End Get
    End Property

    Private m_saCertKeyInputMsg As String() = _
        {   "ライセンスキーを入力してください。", _
            "Input license key." _
        }
    Public Shared ReadOnly Property CERT_KEY_INPUT_MSG() As String
        Get
            Return m_oRes.m_saCertKeyInputMsg(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Title and prompt of the form that asks for a local project ID, laid out the same way as the
    ''' licence key form texts above.
    ''' </summary>
    Private m_saLocalIdFormTitle As String() = _
        {   "ローカルプロジェクト識別ID入力", _
            "Local project ID input." _
        }
    Public Shared ReadOnly Property LOCAL_ID_FORM_TITLE() As String
        Get
            Return m_oRes.m_saLocalIdFormTitle(m_oRes.pLang)
        End Get
    End Property

    Private m_saLocalIdInputMsg As String() = _
        {   "ローカルプロジェクトを識別するIDを入力してください。", _
            "Input Local project ID." _
        }
    Public Shared ReadOnly Property LOCAL_ID_INPUT_MSG() As String
        Get
            Return m_oRes.m_saLocalIdInputMsg(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Creates the instance only on the first call. Later calls do nothing, so repeated calls do
    ''' not rebuild the texts. This must run before any property is read.
    ''' </summary>
    Public Shared Sub InitRes()

        ' m_oRes is Nothing only before the first successful call, because nothing in this class
        ' sets it back. Later calls skip the block and keep the existing instance and its texts.
        If IsNothing(m_oRes) Then
            ' The constructor is Private, but it can still be called from inside the class, so
            ' this is the one place an instance is made.
            m_oRes = New CMainMsgRes

            ' The field initializers run inside New, so every message array is already filled when
            ' Init from CComResBase runs.
            m_oRes.Init()
        End If

    End Sub

    ''' <summary>
    ''' Private, so only InitRes can create an instance and m_oRes stays the only one.
    ''' </summary>
    Private Sub New()

    End Sub

End Class
