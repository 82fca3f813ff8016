Public Class CComMsgRes
    Inherits CComResBase

    ''' <summary>
    ''' Set only by InitRes and never cleared. Until InitRes has run it is Nothing, and every
    ''' accessor in this class then throws NullReferenceException.
    ''' </summary>
    Private Shared m_oRes As CComMsgRes

    ''' <summary>
    ''' Returns Nothing before InitRes. This is the way to reach the tooltip functions and
    ''' PARAM_CHANGE_ALERT, because those are instance members.
    ''' </summary>
    Public Shared ReadOnly Property Inst() As CComMsgRes
        Get
            Return m_oRes
        End Get
    End Property

    ''' <summary>
    ''' データが変更されています。更新しますか？
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DATA_MODIFIED() As String
        Get
            ' Like every accessor below, this reads m_oRes rather than Me, so InitRes must have
            ' run first. With pLang 0 it returns the first array entry, the Japanese text. With
            ' pLang 1 it returns "Data Modified. Update?".
            Return m_oRes.m_saDataModified(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' が入力されていません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NOT_INPUT() As String
        Get
            ' The stored text starts with @1, which the summary leaves out. With pLang 1 the text
            ' is "@1 is needed."; if the caller puts "ID" in place of @1, the user sees "ID is
            ' needed."
            Return m_oRes.m_saNotInput(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' が重複しています。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DUP() As String
        Get
            ' The stored text starts with @1, before the phrase shown in the summary.
            Return m_oRes.m_saDup(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' が選択されていません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NOT_SELECTED() As String
        Get
            ' The stored text starts with @1, before the phrase shown in the summary.
            Return m_oRes.m_saNotSelected(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' をチェックしてください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NOT_CHECKED() As String
        Get
            ' The stored text starts with @1; in English it comes after "Check".
            Return m_oRes.m_saNotChecked(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' が設定されていません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NOT_SPECIFIED() As String
        Get
            ' The stored text starts with @1, before the phrase shown in the summary.
            Return m_oRes.m_saNotSpecified(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' の作成に失敗しました。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property FAILED_TO_MAKE() As String
        Get
            ' Two placeholders: @1 is the thing that failed and @2 follows the sentence. If a
            ' caller replaces only @1, the literal "@2" stays in the text.
            Return m_oRes.m_saFailedToMake(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' の書き込みに失敗しました。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property FAILED_TO_WRITE() As String
        Get
            ' Same @1 and @2 layout as FAILED_TO_MAKE.
            Return m_oRes.m_saFailedToWrite(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' の表示に失敗しました。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property FAILED_TO_DISPLAY() As String
        Get
            ' Carries only @1, with no @2, unlike the two accessors above.
            Return m_oRes.m_saFailedToDisplay(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' これは@1ではありません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NOT_TARGET() As String
        Get
            ' Carries @1.
            Return m_oRes.m_saNotTarget(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 数値以外の入力はできません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ONLY_NUM() As String
        Get
            Return m_oRes.m_saOnlyNum(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 英数字、'_'以外の入力はできません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ONLY_ENG_NUM() As String
        Get
            Return m_oRes.m_saOnlyEngNum(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 英大文字と数字、'_'以外の入力はできません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ONLY_ENG_L_NUM() As String
        Get
            Return m_oRes.m_saOnlyEngLNum(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 整数以外の入力はできません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ONLY_INTEGER() As String
        Get
            Return m_oRes.m_saOnlyInteger(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 正の整数以外の入力はできません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ONLY_POSITIVE_INTEGER() As String
        Get
            Return m_oRes.m_saOnlyPositiveInteger(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 対象データがありません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NO_TARGET() As String
        Get
            Return m_oRes.m_saNoTarget(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 元に戻せません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CANT_UNDO() As String
        Get
            Return m_oRes.m_saCantUndo(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' やり直せません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CANT_REDO() As String
        Get
            Return m_oRes.m_saCantRedo(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' の選択候補がありません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NO_SELECTION() As String
        Get
            ' Carries @1.
            Return m_oRes.m_saNoSelection(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' となるように入力してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property MUST_BE() As String
        Get
            ' Carries @1, which holds the condition the input has to meet.
            Return m_oRes.m_saMustBe(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 削除済み、またはリンク切れのデータ(@1)が存在しています。 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property BROKEN_DATA() As String
        Get
            ' @1 sits in parentheses and stands for the deleted or unlinked data.
            Return m_oRes.m_saBrokenData(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' このデータは既に削除されています。 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DELETED_DATA() As String
        Get
            Return m_oRes.m_saDeletedData(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' は有効な値ではありません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property INVALID_DATA() As String
        Get
            ' Carries @1 before the phrase shown in the summary.
            Return m_oRes.m_saInvalidData(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' このデータは編集中です。 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property EDITING_DATA() As String
        Get
            Return m_oRes.m_saEditingData(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 別のデータから使用されているか、削除不可のデータです。削除できません。 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NOT_DELETABLE_DATA() As String
        Get
            Return m_oRes.m_saNotDeletableData(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 他のデータの更新により、画面を再表示します。 現在の変更状態は破棄されます。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property RE_DISPLAY() As String
        Get
            Return m_oRes.m_saReDisplay(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 他のデータの更新により、画面を再表示します。 ここまでの変更を反映しますか。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property RE_DISPLAY2() As String
        Get
            Return m_oRes.m_saReDisplay2(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 更新できませんでしたので現在の変更状態は破棄されます。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CANNOT_UPDATED() As String
        Get
            Return m_oRes.m_saCannotUpdated(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' このデータは削除処理中です。編集できません。  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CANNOT_EDIT() As String
        Get
            Return m_oRes.m_saCannotEdit(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' は使用できません。  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CANNOT_USE() As String
        Get
            ' Carries @1.
            Return m_oRes.m_saCannotUse(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' タスクとタイマーのインターバルが一致しません。
    ''' It is necessary to match Interval of Task to one of Timer by modifying frequency dividing value for runnning Task as correct timing.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property INTERVAL_MISMATCH() As String
        Get
            ' Both language texts are two lines long; see the array below.
            Return m_oRes.m_saIntervalMismatch(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' この処理を行うとこのデータも更新されます。よろしいですか？
    ''' This operation makes current data updated. Will you continue?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property OPERATION_CONFIRM() As String
        Get
            Return m_oRes.m_saOperationConfirm(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' @ファイルを選択してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SELECT_FILE() As String
        Get
            ' The placeholder in the stored text is @1, not the bare @ shown in the summary.
            Return m_oRes.m_saSelectFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' @ファイルの保存先を選択してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SELECT_SAVE_FILE() As String
        Get
            ' The placeholder in the stored text is @1, not the bare @ shown in the summary.
            Return m_oRes.m_saSelectSaveFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' システムエラーが発生しました。(処理名)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SYS_ERR() As String
        Get
            ' @1 sits in parentheses at the end; the summary's (処理名) marks its place.
            Return m_oRes.m_saSysErr(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' システムエラーが発生しました。アプリを再起動してください。  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SYS_ERR_END() As String
        Get
            ' Has no placeholder. The text ends with the value of CMainFileRes.Inst.MAIL_ADDR as
            ' read when InitRes built the instance, so later changes to that value do not appear
            ' here.
            Return m_oRes.m_saSysErrEnd(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' @ファイルがありません。@
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NO_FILE() As String
        Get
            ' Carries @1 and @2, where the summary shows bare @ marks.
            Return m_oRes.m_saNoFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' このデータは他のプロジェクトによりチェックアウト中です。更新できません。
    ''' Cannot update the current data. This data is checked out by other project.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CUR_REC_IS_CHECKED_OUT() As String
        Get
            ' The six messages from here differ by subject (this data or related data) and by
            ' action (update, modify or delete). Pick one by both.
            Return m_oRes.m_saCurRecIsCheckedOut(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' このデータは他のプロジェクトにより変更されています。最新情報を取得してください。
    ''' This data is modified by other project. It is necessary to get the latest model.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CUR_REC_IS_MODIFIED() As String
        Get
            Return m_oRes.m_saCurRecIsModified(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' このデータは他のプロジェクトによりチェックアウト中です。削除できません。
    ''' Cannot delete the current data. This data is checked out by other project.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CUR_REC_IS_CHECKED_OUT_FOR_DEL() As String
        Get
            Return m_oRes.m_saCurRecIsCheckedOutForDel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 関連データが他のプロジェクトによりチェックアウト中のため、このデータの更新はできません。
    ''' Cannot update the current data. Related data is checked out by other project.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property RELATED_REC_IS_CHECKED_OUT() As String
        Get
            Return m_oRes.m_saRelatedRecIsCheckedOut(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 関連データが他のプロジェクトにより変更されています。最新情報を取得してください。
    ''' This data is modified by other project. It is necessary to get the latest model.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property RELATED_REC_IS_MODIFIED() As String
        Get
            ' Backed by m_saCurRelatedIsModified. Its English entry is word for word the same as
            ' the one for CUR_REC_IS_MODIFIED, so only the Japanese text tells the two apart.
            Return m_oRes.m_saCurRelatedIsModified(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 関連データが他のプロジェクトによりチェックアウト中のため、このデータの削除はできません。
    ''' Cannot delete the current data. Related data is checked out by other project.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property RELATED_REC_IS_CHECKED_OUT_FOR_DEL() As String
        Get
            Return m_oRes.m_saRelatedRecIsCheckedOutForDel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 出力先のフォルダを表示する
    ''' Display output folder.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DISPLAY_OUTPUT_DIR() As String
        Get
            Return m_oRes.m_saDisplayOutputDir(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 出力ファイルを表示する
    ''' Display output file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DISPLAY_OUTPUT_FILE() As String
        Get
            Return m_oRes.m_saDisplayOutputFile(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' ツリーのデータが全て取得され表示される時にチェック状態をクリアされないようにする
    ''' Keep Check State 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property KEEP_CHECK_STATE() As String
        Get
            ' Backed by m_saKeepCheckStat, whose texts are shorter than the summary.
            Return m_oRes.m_saKeepCheckStat(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 複数パラメータからシンボルを設定
    ''' Set Symbol by multiple Parameters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SET_SYMBOL_BY_MULTI_PARAM() As String
        Get
            Return m_oRes.m_saSetSymbolByMultiParam(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 選択候補
    ''' Choices
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CHOICES() As String
        Get
            Return m_oRes.m_saChoices(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' パラメータは、別のモデルからコピーすることもできます。
    ''' Copy Parameters from other Elements 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property COPY_FROM_OTHER_MODEL() As String
        Get
            Return m_oRes.m_saCopyFromOtherModel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 複数パラメータ間区切り文字　(省略時は改行区切り)
    ''' Delimiter for multiple Parameters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ADDITION_CHAR() As String
        Get
            Return m_oRes.m_saAdditionChar(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' デフォルト値の場合は出力しない
    ''' No output if the Value is default 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DEF_NOT_OUTPUT() As String
        Get
            Return m_oRes.m_saDefNotOutput(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' シンボルに対応するValueを設定する
    ''' Set Value to Symbol
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SET_VARIABLE_TO_SYMBOL() As String
        Get
            ' Backed by m_saSetValToSymbol.
            Return m_oRes.m_saSetValToSymbol(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 読み取り専用、または自動設定
    ''' Readonly / auto-Value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property READONLY_OR_AUTOMATIC_SETTING() As String
        Get
            Return m_oRes.m_saReadonlyOrAutomaticSetting(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 計算式の設定方法
    ''' How to make Formula
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property HOW_TO_MAKE_FORMULA() As String
        Get
            Return m_oRes.m_saHowToMakeFormula(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' パラメータの作成方法
    ''' How to make Parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property HOW_TO_MAKE_PARAM() As String
        Get
            Return m_oRes.m_saHowToMakeParam(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 入出力パラメータの割り当て
    ''' Assign I/O Parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ASSIGN_IO_PARAM() As String
        Get
            Return m_oRes.m_saAssignIOParam(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' ディレクティブ
    ''' Directive
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DIRECTIVE() As String
        Get
            Return m_oRes.m_saDirective(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 定義ファイル等
    ''' Definition files
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DEFINITION_FILE_ETC() As String
        Get
            Return m_oRes.m_saDefinitionFileEtc(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' パラメータ
    ''' Parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PORT_IO_BY_PARAM() As String
        Get
            Return m_oRes.m_saPortIoByParam(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 解析できません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PARSE_ERR() As String
        Get
            ' The text is a heading, a line break, then @1 on its own line, in both languages.
            Return m_oRes.m_saParseErr(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 解析できない文字が含まれています。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PARSE_ERR_CHR() As String
        Get
            ' Same layout as PARSE_ERR: a heading, then @1 on the next line.
            Return m_oRes.m_saParseErrChr(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' キー[@1]に対応する項目がありません。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NO_ITEM() As String
        Get
            ' @1 sits inside square brackets and stands for the key.
            Return m_oRes.m_saNoItem(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' レジスタ側データを削除すると、プラットフォームインタフェース側のデータも削除されます。よろしいですか。
    ''' If register data is deleted, platform interface data will be deleted, too. Do you wish to continue?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CONFIRM_REG_DEL() As String
        Get
            Return m_oRes.m_saConfirmRegDel(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' このデータに対してプラットフォームインタフェースの情報を作成、または更新しますか？
    ''' Do you wish to make or update platform interface data from this data?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CONFIRM_CONF_UPDATE() As String
        Get
            Return m_oRes.m_saConfirmConfUpdate(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' パラメータ(@1)の設定値が(@2)の条件を超えています。入力値を変更する必要があります。 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PARAM_LIMIT_OVER() As String
        Get
            ' Carries @1 for the parameter and @2 for the condition it exceeds.
            Return m_oRes.m_saParamLimitOver(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 入出力用パラメータの値が同じになっています。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property IO_PARAM_SAME() As String
        Get
            Return m_oRes.m_saIoParamSame(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' プライオリティ用パラメータの値が同じになっています。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PRTY_PARAM_SAME() As String
        Get
            Return m_oRes.m_saPrtyParamSame(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 有効化するものにチェックを入れてください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property VALID_CHK() As String
        Get
            ' Backed by m_saValidatingChk.
            Return m_oRes.m_saValidatingChk(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' (※省略時には改行で複数パラメータを連結します。)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property NOT_LINE_BREAK_BUT_ADD_CHAR() As String
        Get
            Return m_oRes.m_saNotLineBreakButAddChar(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' I/Fモデルに同じパラメータが登録済みのため、IDを変更します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property PARAM_DUP() As String
        Get
            Return m_oRes.m_saParamDup(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' I/Fモデルに同じマクロが登録済みのため、名前を変更します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property MACRO_DUP() As String
        Get
            Return m_oRes.m_saMacroDup(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' 関数を追加します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TOOL_TIP_FUNC_ADD() As String
        ' This is an instance function, unlike the Shared properties above, so call it through
        ' Inst. It still reads m_oRes, which is the same object as Me, because New is private and
        ' only InitRes creates an instance.
        Return m_oRes.m_saToolTipFuncAdd(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' 関数を削除します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TOOL_TIP_FUNC_DEL() As String
        ' Instance function; call it through Inst.
        Return m_oRes.m_saToolTipFuncDel(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' コードへの挿入メニューを表示します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TOOL_TIP_CODE_INSERT() As String
        ' Instance function; call it through Inst.
        Return m_oRes.m_saToolTipCodeInsert(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' 関数の使用方法
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TOOL_TIP_HOW_TO_USE_FUNC() As String
        ' Instance function; call it through Inst.
        Return m_oRes.m_saToolTipHowToUseFunc(m_oRes.pLang)
    End Function

    ''' <summary>
    ''' 関数の作成方法
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TOOL_TIP_HOW_TO_MAKE_FUNC() As String
        ' Instance function; call it through Inst.
        Return m_oRes.m_saToolTipHowToMakeFunc(m_oRes.pLang)
    End Function


    ''' <summary>
    ''' 作成済みの変数が削除されます。よろしいですか。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PARAM_CHANGE_ALERT() As String
        Get
            ' This is an instance property, not Shared. CComMsgRes.PARAM_CHANGE_ALERT does not
            ' compile; use Inst.PARAM_CHANGE_ALERT after InitRes.
            Return m_oRes.m_saParamChangeAlert(m_oRes.pLang)
        End Get
    End Property

    ''' <summary>
    ''' Creates the single instance on the first call; later calls do nothing. It must run before
    ''' Inst or any accessor is used.
    ''' </summary>
    Public Shared Sub InitRes()
        If IsNothing(m_oRes) Then
            ' Building the instance runs every field initializer below, including the read of
            ' CMainFileRes.Inst.MAIL_ADDR. If CMainFileRes.Inst returns Nothing at this point,
            ' this line throws NullReferenceException.
            m_oRes = New CComMsgRes
            ' m_oRes is assigned before Init runs. If Init throws, the next InitRes call sees a
            ' non-Nothing m_oRes and skips Init.
            m_oRes.Init()
        End If
    End Sub

    ''' <summary>
    ''' Private, so InitRes is the only place an instance is made. The field arrays below are filled
    ''' as part of this constructor, before InitRes calls Init.
    ''' </summary>
    Private Sub New()


    End Sub

    ''' <summary>
    ''' Every array keeps exactly two entries, Japanese first and English second, because the
    ''' accessors index them with pLang. A new message needs its own array here and an accessor
    ''' above.
    ''' </summary>
    Private m_saDataModified() As String = {"データが変更されています。更新しますか？", "Data Modified. Update?"}
    Private m_saNotInput() As String = {"@1が入力されていません。", "@1 is needed."}
    Private m_saDup() As String = {"@1が重複しています。", "@1 is duplicated."}
    Private m_saNotSelected() As String = {"@1が選択されていません。", "@1 is not selected."}
    Private m_saNotChecked() As String = {"@1をチェックしてください。", "Check @1."}
    Private m_saNotSpecified() As String = {"@1が設定されていません。", "@1 is not specified."}
    Private m_saFailedToMake() As String = {"@1の作成に失敗しました。@2", "Failed to make @1. @2."}
    Private m_saFailedToWrite() As String = {"@1の書き込みに失敗しました。@2", "Failed to write @1. @2."}
    Private m_saFailedToDisplay() As String = {"@1の表示に失敗しました。", "Failed to display @1."}
    Private m_saNotTarget() As String = {"これは@1ではありません。", "This is not @1."}
    Private m_saOnlyNum() As String = {"数値以外の入力はできません。", "Input character is only number."}
    Private m_saOnlyEngNum() As String = {"英数字、'_'以外の入力はできません。", "Input character is only English, number and '_'."}
    Private m_saOnlyEngLNum() As String = {"英大文字と数字、'_'以外の入力はできません。", "Input character is only English big letter, number and '_'."}
    Private m_saOnlyInteger() As String = {"整数以外の入力はできません。", "Input character is only Integer."}
    Private m_saOnlyPositiveInteger() As String = {"正の整数以外の入力はできません。", "Input character is only Positive Integer."}
    Private m_saNoTarget() As String = {"対象データがありません。", "No target data."}
    Private m_saCantUndo() As String = {"元に戻せません。", "Can not undo."}
    Private m_saCantRedo() As String = {"やり直せません。", "Can not redo."}
    Private m_saNoSelection() As String = {"@1の選択候補がありません。", "No available choices of @1."}
    Private m_saMustBe() As String = {"@1となるように入力してください。", "Must be @1."}
    Private m_saBrokenData() As String = {"削除済み、またはリンク切れのデータ(@1)が存在しています。", "Deleted data or link deleted data (@1) remains."}
    Private m_saDeletedData() As String = {"このデータは既に削除されています。", "This data is deleted."}
    Private m_saInvalidData() As String = {"@1は有効な値ではありません。", "@1 is not available value."}
    Private m_saEditingData() As String = {"このデータは編集中です。", "This data is beeing edited."}
    Private m_saNotDeletableData() As String = {"別のデータから使用されているか、削除不可のデータです。削除できません。", "This data is refered from other data or is not able to be deleted."}
    ''' <summary>
    ''' The Japanese text breaks into two lines with ControlChars.NewLine, while the English text
    ''' stays on one line.
    ''' </summary>
    Private m_saReDisplay() As String = {"他のデータの更新により、画面を再表示します。" & ControlChars.NewLine & "現在の変更状態は破棄されます。", "This form will be redisplayed. The current settings will be canceled."}
    Private m_saReDisplay2() As String = {"他のデータの更新により、画面を再表示します。" & ControlChars.NewLine & "ここまでの変更を反映しますか。", "This form will be redisplayed. Apply the current settings?"}
    Private m_saCannotUpdated() As String = {"更新できませんでしたので現在の変更状態は破棄されます。", "Could not be updated! The current settings will be canceled."}
    Private m_saCannotEdit() As String = {"このデータは削除処理中です。編集できません。", "Cannot edit this data! It is on delete operation."}
    Private m_saCannotUse() As String = {"@1は使用できません。", "Cannot use @1."}
    ''' <summary>
    ''' The &amp; and line continuation build a single element per language, so the array still has
    ''' two entries. Both texts break after the first sentence.
    ''' </summary>
    Private m_saIntervalMismatch() As String = {"タスクとタイマのインターバルが一致しません。" & ControlChars.NewLine & "正確にタスクを起動するには分周等を調整してインターバルを一致させてください。", "Intervals of Task and Timer are mismatched." & ControlChars.NewLine & _
                                                "It is necessary to match interval of Task to one of Timer by modifying frequency dividing value for runnning Task as correct timing."}
    Private m_saOperationConfirm() As String = {"この処理を行うとこのデータも更新されます。よろしいですか？", "This operation makes current data updated. Will you continue?"}
    Private m_saSelectFile() As String = {"@1ファイルを選択してください。", "Select @1 file."}
    Private m_saSelectSaveFile() As String = {"@1ファイルの保存先を選択してください。", "Select save directory for @1 file"}
    Private m_saSysErr() As String = {"システムエラーが発生しました。(@1)", "System error occured (@1)."}
    ''' <summary>
    ''' Each language gets three lines: the error sentence, a contact heading, then the MAIL_ADDR
    ''' value. The joining happens once, when InitRes builds the instance.
    ''' </summary>
    Private m_saSysErrEnd() As String = {"システムエラーが発生しました。アプリケーションを終了し、再起動してください。" & ControlChars.NewLine & "障害のご連絡はこちらまで" & ControlChars.NewLine & CMainFileRes.Inst.MAIL_ADDR, "System error occured. This application needs to be closed." & ControlChars.NewLine & "Information Address" & ControlChars.NewLine & CMainFileRes.Inst.MAIL_ADDR}
    Private m_saNoFile() As String = {"@1ファイルがありません。@2", "There is no file @1. @2."}
    Private m_saCurRecIsCheckedOut() As String = {"このデータは他のプロジェクトによりチェックアウト中です。更新できません。", "Cannot update the current data. This data is checked out by other project."}
    Private m_saCurRecIsModified() As String = {"このデータは他のプロジェクトにより変更されています。最新情報を取得してください。", "This data is modified by other project. It is necessary to get the latest model."}
    Private m_saCurRecIsCheckedOutForDel() As String = {"このデータは他のプロジェクトによりチェックアウト中です。削除できません。", "Cannot delete the current data. This data is checked out by other project."}
    Private m_saRelatedRecIsCheckedOut() As String = {"関連データが他のプロジェクトによりチェックアウト中のため、このデータの更新はできません。", "Cannot update the current data. Related data is checked out by other project."}
    Private m_saCurRelatedIsModified() As String = {"関連データが他のプロジェクトにより変更されています。最新情報を取得してください。", "This data is modified by other project. It is necessary to get the latest model."}
    Private m_saRelatedRecIsCheckedOutForDel() As String = {"関連データが他のプロジェクトによりチェックアウト中のため、このデータの削除はできません。", "Cannot delete the current data. Related data is checked out by other project."}
    Private m_saDisplayOutputDir() As String = {"出力先のフォルダを表示する", "Display output folder."}
    Private m_saDisplayOutputFile() As String = {"出力ファイルを表示する", "Display output file."}
    Private m_saKeepCheckStat() As String = {"チェック状態を保持する", "Keep check state."}
    Private m_saSetSymbolByMultiParam() As String = {"複数パラメータでシンボルを設定", "Set symbol by multiple parameters"}
    Private m_saChoices() As String = {"選択候補", "Choices"}
    Private m_saCopyFromOtherModel() As String = {"別のモデルからコピーする", "Copy parameters from other elements"}
    Private m_saAdditionChar() As String = {"複数パラメータによるマクロ置換時の区切り文字", "Delimiter for multiple Parameters replacement"}
    Private m_saDefNotOutput() As String = {"デフォルトの場合、コード出力しない", "No output if the value is default"}
    Private m_saSetValToSymbol() As String = {"シンボルに値を設定", "Set value to symol"}
    Private m_saReadonlyOrAutomaticSetting() As String = {"読み取り専用、または自動設定", "Readonly / auto-value"}
    Private m_saHowToMakeFormula() As String = {"計算式の設定方法", "How to make formula"}
    Private m_saHowToMakeParam() As String = {"パラメータの作成方法", "How to make parameter"}
    Private m_saAssignIOParam() As String = {"入出力パラメータの割り当て", "Assign I/O Parameter"}
    Private m_saDirective() As String = {"ディレクティブ", "Directive"}
    Private m_saDefinitionFileEtc() As String = {"定義ファイル等", "Definition files, ..."}
    Private m_saPortIoByParam() As String = {"パラメータ", "Parameter"}
    Private m_saParseErr() As String = {"解析できません。" & ControlChars.NewLine & "@1", "Parse error" & ControlChars.NewLine & "@1"}
    Private m_saParseErrChr() As String = {"解析できない文字が含まれています。" & ControlChars.NewLine & "@1", "Invalid character exists." & ControlChars.NewLine & "@1"}
    Private m_saNoItem() As String = {"キー[@1]に対応する項目がありません。", "There is no item for key [@1]."}
    Private m_saConfirmRegDel() As String = {"レジスタ側データを削除すると、プラットフォームインタフェース側のデータも削除されます。よろしいですか。", "If register data is deleted, platform interface data will be deleted, too. Do you wish to continue?"}
    Private m_saConfirmConfUpdate() As String = {"このデータに対してプラットフォームインタフェースの情報を作成、または更新しますか。", "Do you wish to make or update platform interface data from this data?"}
    Private m_saParamLimitOver() As String = {"パラメータ(@1)の設定値が(@2)の条件を超えています。入力値を変更する必要があります。", "The settings of parameter (@1) value has been over (@2) limit. It is necessary to correct input values."}
    Private m_saIoParamSame() As String = {"入出力用パラメータの値が同じになっています。", "The settings of input/output parameters are same."}
    Private m_saPrtyParamSame() As String = {"プライオリティ用パラメータの値が同じになっています。", "The settings of priority parameters are same."}
    Private m_saValidatingChk() As String = {"有効化するものにチェックを入れてください。", "Check items to be validated."}
    Private m_saNotLineBreakButAddChar() As String = {"(※省略時には改行で複数パラメータを連結します。)", "(If not specified, multiple Parameters are replaced with line break.)"}
    Private m_saParamDup() As String = {"I/Fモデルに同じパラメータが登録済みのため、IDを変更します。", "Same ID Parameter is exists in I/F Model. ID will be changed."}
    Private m_saMacroDup() As String = {"I/Fモデルに同じマクロが登録済みのため、名前を変更します。", "Same Macro is exists in I/F Model. Macro name will be changed."}
    Private m_saToolTipFuncAdd() As String = {"関数を追加します", "Add a function"}
    Private m_saToolTipFuncDel() As String = {"関数を削除します", "Delete a function"}
    Private m_saToolTipCodeInsert() As String = {"コードへの挿入メニューを表示します", "Display insert menu for a code"}
    Private m_saToolTipHowToUseFunc() As String = {"関数の使用方法", "How to use function"}
    Private m_saToolTipHowToMakeFunc() As String = {"関数の作成方法", "How to make function"}
    Private m_saParamChangeAlert() As String = {"作成済みの変数が削除されます。よろしいですか。", "Variables will be deleted. Do you wish to continue?"}


End Class
