' Supplies the tool's fixed two-language words. Each term is a private two-entry String array,
' with the Japanese label at index 0 and the English label at index 1. A public accessor returns
' the entry chosen by the pLang value inherited from CComResBase. The shared Inst property builds
' the single instance on first use and runs Init once. Every accessor reads its array through the
' shared m_oRes rather than Me. DLY_DSCN alone rebuilds its array from an argument on each call
' before indexing it.
Imports Models.Asg
Imports Models.Com
Imports Models.Dfd
Imports Models.Ast
Imports Models.Cpt
Imports Models.Sct
Imports Models.UiDef


Namespace Mdl

    ''' <summary>
    ''' Every word table is an instance field, so the arrays exist once Inst has constructed the
    ''' instance. All arrays hold exactly two entries, so any pLang value other than 0 or 1 makes
    ''' each accessor throw IndexOutOfRangeException.
    ''' </summary>
    Public Class CWordRes : Inherits CComResBase

        ' 自身のクラスのstatic変数
        Private Shared m_oRes As CWordRes

        ' インスタンス取得
        Public Shared ReadOnly Property Inst() As CWordRes
            Get
                ' 変数がNOTHINGの場合、インスタンスを作成する
                If IsNothing(m_oRes) Then
                    ' Field initializers run during New, so every word array is filled before Init
                    ' is called. Init runs only on the first read of Inst, because later reads
                    ' find m_oRes already set and skip this block.
                    m_oRes = New CWordRes
                    ' 初期化処理
                    m_oRes.Init()
                End If
                ' 変数を返す
                Return m_oRes
            End Get
        End Property

        ' 一般語句

        ' モデルデータ
        Private m_saMdlDt() As String = New String() { _
            "モデルデータ", "Model Data" _
            }
        ''' <summary>
        ''' This is the pattern for every accessor below: the array of the shared instance is
        ''' indexed by that instance's pLang. pLang 0 returns the Japanese label and pLang 1 returns
        ''' 'Model Data'. Because the lookup goes through m_oRes, the shared instance's language
        ''' setting decides the result. The only New in the class assigns m_oRes at once, so it is
        ''' set whenever an instance exists to call this on.
        ''' </summary>
        Public Function MODEL_DATA() As String
            Return m_oRes.m_saMdlDt(m_oRes.pLang)
        End Function

        'ハードフェーズ1モデル名称
        Private m_saCtxModel() As String = New String() { _
            "コンテキストダイアグラム", "Context Diagram" _
            }
        ''' <summary>
        ''' Reads m_saCtxModel. With pLang 1 it gives 'Context Diagram', while CONTEXT_MODEL gives
        ''' 'Context Model', so the two similar names return different words.
        ''' </summary>
        Public Function CTX_MODEL() As String
            Return m_oRes.m_saCtxModel(m_oRes.pLang)
        End Function

        'ハードフェーズ2モデル名称
        Private m_saHwModel() As String = New String() { _
            "コンテキストモデル", "Context Model" _
            }
        ''' <summary>
        ''' Backed by m_saHwModel, not m_saCtxModel. To change the 'Context Model' text, edit that
        ''' field; the method name does not match the field name.
        ''' </summary>
        Public Function CONTEXT_MODEL() As String
            Return m_oRes.m_saHwModel(m_oRes.pLang)
        End Function

        '機能モデル
        Private m_saFeaModel() As String = New String() { _
            "機能モデル", "Feature Model" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Feature Model'. ELM_NM_FE_MODULE, FEATURE and ELM_NM_REQ each
        ''' keep their own feature wording in other arrays.
        ''' </summary>
        Public Function FEA_MODEL() As String
            Return m_oRes.m_saFeaModel(m_oRes.pLang)
        End Function

        '要求モデル
        Private m_saReqModel() As String = New String() { _
            "要求モデル", "Requirement Model" _
            }
        ''' <summary>
        ''' With pLang 1, m_saReqModel(1) yields 'Requirement Model'. ELM_NM_REQ further down
        ''' returns 'Feature Requirement', a different text.
        ''' </summary>
        Public Function REQ_MODEL() As String
            Return m_oRes.m_saReqModel(m_oRes.pLang)
        End Function

        'タイミングモデル
        Private m_saTimingModel() As String = New String() { _
            "タイミングモデル", "Timing Model" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Timing Model'. TASK_ATTR_TIMING_KIND and TASK_ATTR_TIMING_ELM
        ''' return other timing words from their own arrays.
        ''' </summary>
        Public Function TIMING_MODEL() As String
            Return m_oRes.m_saTimingModel(m_oRes.pLang)
        End Function

        'pf モデル
        Private m_saPfModel() As String = New String() { _
            "プラットフォームモデル", "Platform Model" _
            }
        ''' <summary>
        ''' PF_MODEL, PF_REG_MODEL and PF_IF_MODEL read three separate arrays. None is built from
        ''' PF_MODEL's text, so renaming the platform wording means editing each array.
        ''' </summary>
        Public Function PF_MODEL() As String
            Return m_oRes.m_saPfModel(m_oRes.pLang)
        End Function

        'pf レジスタモデル
        Private m_saPfRegModel() As String = New String() { _
            "プラットフォームレジスタモデル", "Platform Register Model" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Platform Register Model'. REG_MODEL further down returns only
        ''' 'Register Model'.
        ''' </summary>
        Public Function PF_REG_MODEL() As String
            Return m_oRes.m_saPfRegModel(m_oRes.pLang)
        End Function

        'pf Ｉ／Ｆ
        Private m_saPfIfModel() As String = New String() { _
            "プラットフォームインタフェースモデル", "Platform Interface Model" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Platform Interface Model', read from m_saPfIfModel.
        ''' </summary>
        Public Function PF_IF_MODEL() As String
            Return m_oRes.m_saPfIfModel(m_oRes.pLang)
        End Function

        '制約条件
        Private m_saElmNmConstCond() As String = New String() { _
            "制約条件", "Constraint Condition" _
            }
        ''' <summary>
        ''' The element-name accessors from here on share the ELM_NM_ prefix, but each keeps its own
        ''' array. Two entries with equal text do not stay in step when one is edited.
        ''' </summary>
        Public Function ELM_NM_CONSTRAINT_COND() As String
            Return m_oRes.m_saElmNmConstCond(m_oRes.pLang)
        End Function

        ' 外部要素
        Private m_saElmNmHwElm() As String = New String() { _
            "外部要素", "External Element" _
            }
        ''' <summary>
        ''' Reads m_saElmNmHwElm. The field name and the accessor name differ, so search by the
        ''' field when changing the 'External Element' text.
        ''' </summary>
        Public Function ELM_NM_EXT_ELM() As String
            Return m_oRes.m_saElmNmHwElm(m_oRes.pLang)
        End Function

        ' データ
        Private m_saElmNmDt() As String = New String() { _
            "データ", "Data" _
            }
        ''' <summary>
        ''' Returns the same pair of texts as ELM_NM_DATA_ELM and DATA, but each of the three reads
        ''' a different array. Editing one leaves the other two unchanged.
        ''' </summary>
        Public Function ELM_NM_DT() As String
            Return m_oRes.m_saElmNmDt(m_oRes.pLang)
        End Function

        ' 外部データ
        Private m_saElmNmDtExt() As String = New String() { _
            "外部データ", "External Data" _
            }
        ''' <summary>
        ''' With pLang 1, m_saElmNmDtExt(1) gives 'External Data'. ELM_NM_DT is not consulted, so
        ''' the two 'Data' words are stored twice.
        ''' </summary>
        Public Function ELM_NM_DT_EXT() As String
            Return m_oRes.m_saElmNmDtExt(m_oRes.pLang)
        End Function

        ' プロセス間データ
        Private m_saElmNmDtIntr() As String = New String() { _
            "プロセス間データ", "Inter-process Data" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Inter-process Data'. ELM_NM_TASK_DT returns the separate
        ''' 'Inter-task Data' wording.
        ''' </summary>
        Public Function ELM_NM_DT_INTR() As String
            Return m_oRes.m_saElmNmDtIntr(m_oRes.pLang)
        End Function


        ' イベント
        Private m_saElmNmDtEvnt() As String = New String() { _
            "イベント", "Event" _
            }
        ''' <summary>
        ''' Although it sits among the data names, it returns only 'Event' in English. The event
        ''' attribute accessors further down read their own arrays.
        ''' </summary>
        Public Function ELM_NM_DT_EVNT() As String
            Return m_oRes.m_saElmNmDtEvnt(m_oRes.pLang)
        End Function


        ''' <summary>
        ''' Full and short forms are stored as separate arrays rather than derived from each other.
        ''' ELM_NM_DT_STORE gives 'Data Store' and ELM_NM_DT_STORE_SHORT gives 'Store', so both need
        ''' editing together.
        ''' </summary>
        Private m_saElmNmDtStore() As String = New String() { _
            "データストア", "Data Store" _
            }
        Public Function ELM_NM_DT_STORE() As String
            Return m_oRes.m_saElmNmDtStore(m_oRes.pLang)
        End Function

        Private m_saElmNmDtStoreShort() As String = New String() { _
            "ストア", "Store" _
            }
        ''' <summary>
        ''' The short form comes from m_saElmNmDtStoreShort(pLang) directly; it is not cut from the
        ''' full label.
        ''' </summary>
        Public Function ELM_NM_DT_STORE_SHORT() As String
            Return m_oRes.m_saElmNmDtStoreShort(m_oRes.pLang)
        End Function

        ''' <summary>
        ''' Same full-and-short split as the store labels. ELM_NM_DT_PRC_LOCAL returns 'Process
        ''' Local Data' and ELM_NM_DT_PRC_LOCAL_SHORT returns 'Local' in English.
        ''' </summary>
        Private m_saElmNmPrcLocalDt() As String = New String() { _
            "プロセスローカルデータ", "Process Local Data" _
            }
        Public Function ELM_NM_DT_PRC_LOCAL() As String
            Return m_oRes.m_saElmNmPrcLocalDt(m_oRes.pLang)
        End Function

        Private m_saElmNmPrcLocalDtShort() As String = New String() { _
            "ローカル", "Local" _
            }
        Public Function ELM_NM_DT_PRC_LOCAL_SHORT() As String
            Return m_oRes.m_saElmNmPrcLocalDtShort(m_oRes.pLang)
        End Function


        ''' <summary>
        ''' ELM_NM_DT_GRP returns 'Data Group' and ELM_NM_DT_GRP_SHORT returns 'Group'. This is the
        ''' third full-and-short pair kept as two independent arrays.
        ''' </summary>
        Private m_saDtGrp() As String = New String() { _
            "データグループ", "Data Group" _
            }
        Public Function ELM_NM_DT_GRP() As String
            Return m_oRes.m_saDtGrp(m_oRes.pLang)
        End Function

        Private m_saDtGrpShort() As String = New String() { _
            "グループ", "Group" _
            }
        Public Function ELM_NM_DT_GRP_SHORT() As String
            Return m_oRes.m_saDtGrpShort(m_oRes.pLang)
        End Function

        ' 内部データ
        Private m_saElmNmIntrDt() As String = New String() { _
            "内部データ", "Internal Data" _
            }
        ''' <summary>
        ''' Reads m_saElmNmIntrDt. With pLang 1 the result is 'Internal Data', which is separate
        ''' from the 'Inter-process Data' of ELM_NM_DT_INTR.
        ''' </summary>
        Public Function ELM_NM_INTR_DT() As String
            Return m_oRes.m_saElmNmIntrDt(m_oRes.pLang)
        End Function

        ' 値グループ
        Private m_saElmNmValueGrp() As String = New String() { _
            "値グループ", "Value Group" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Value Group'. VALUE further down returns only 'Value' from a
        ''' different array.
        ''' </summary>
        Public Function ELM_NM_VALUE_GRP() As String
            Return m_oRes.m_saElmNmValueGrp(m_oRes.pLang)
        End Function

        Private m_saElmNmReq() As String = New String() { _
            "機能要件", "Feature Requirement" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Feature Requirement', which differs from REQ_MODEL's
        ''' 'Requirement Model' even though both names mention requirements.
        ''' </summary>
        Public Function ELM_NM_REQ() As String
            Return m_oRes.m_saElmNmReq(m_oRes.pLang)
        End Function


        Private m_saElmNmTimingCond() As String = New String() { _
            "タイミング条件", "Timing Condition" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Timing Condition', read from m_saElmNmTimingCond. CONDITION
        ''' holds the bare 'Condition' word elsewhere.
        ''' </summary>
        Public Function ELM_NM_TIMING_COND() As String
            Return m_oRes.m_saElmNmTimingCond(m_oRes.pLang)
        End Function

        Private m_saElmNmDfd() As String = New String() { _
            "フィールド", "Field" _
            }
        ''' <summary>
        ''' Returns the entries of m_saElmNmDfd, whose English text is 'Field'. Go by the stored
        ''' words, not the accessor name, when choosing it for a caption.
        ''' </summary>
        Public Function ELM_NM_DFD() As String
            Return m_oRes.m_saElmNmDfd(m_oRes.pLang)
        End Function

        Private m_saWorker() As String = New String() { _
            "ワーカー", "Worker" _
            }
        ''' <summary>
        ''' With pLang 1, m_saWorker(1) yields 'Worker'. No other accessor shares this array.
        ''' </summary>
        Public Function WORKER() As String
            Return m_oRes.m_saWorker(m_oRes.pLang)
        End Function

        Private m_saElmNmDataElm() As String = New String() { _
            "データ", "Data" _
            }
        ''' <summary>
        ''' This is the second copy of the Japanese and English 'Data' pair. It reads
        ''' m_saElmNmDataElm, not the array behind ELM_NM_DT or DATA.
        ''' </summary>
        Public Function ELM_NM_DATA_ELM() As String
            Return m_oRes.m_saElmNmDataElm(m_oRes.pLang)
        End Function

        Private m_saBehavior() As String = New String() { _
            "ビヘイビア", "Behavior" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Behavior'. ELM_NM_NESTED_LOGIC returns 'Nested Behavior' from
        ''' its own array rather than adding a word to this one.
        ''' </summary>
        Public Function BEHAVIOR() As String
            Return m_oRes.m_saBehavior(m_oRes.pLang)
        End Function

        '入れ子ビヘイビア
        Private m_saElmNestedLogic() As String = New String() { _
            "入れ子ビヘイビア", "Nested Behavior" _
            }
        ''' <summary>
        ''' Reads m_saElmNestedLogic. The accessor name says logic, but the stored English text is
        ''' 'Nested Behavior'.
        ''' </summary>
        Public Function ELM_NM_NESTED_LOGIC() As String
            Return m_oRes.m_saElmNestedLogic(m_oRes.pLang)
        End Function

        Private m_saElmNmTask() As String = New String() { _
            "タスク", "Task" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Task'. The inter-task labels that follow each keep full text
        ''' in their own arrays.
        ''' </summary>
        Public Function ELM_NM_TASK() As String
            Return m_oRes.m_saElmNmTask(m_oRes.pLang)
        End Function

        Private m_saElmNmTaskDt() As String = New String() { _
            "タスク間データ", "Inter-task Data" _
            }
        Public Function ELM_NM_TASK_DT() As String
            ' With pLang 1, m_saElmNmTaskDt(1) gives 'Inter-task Data'. TASK_ATTR_INTER_TASK
            ' returns just 'Inter-task' from another array.
            Return m_oRes.m_saElmNmTaskDt(m_oRes.pLang)
        End Function


        Private m_saElmNmTaskDfd() As String = New String() { _
            "タスク間DFD", "Inter-task Dfd" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Inter-task Dfd', spelled as stored in m_saElmNmTaskDfd.
        ''' </summary>
        Public Function ELM_NM_TASK_DFD() As String
            Return m_oRes.m_saElmNmTaskDfd(m_oRes.pLang)
        End Function

        Private m_saElmNmTaskCopyDt() As String = New String() { _
            "タスク間コピーデータ", "Inter-task Copied Data" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Inter-task Copied Data'. It is independent of ELM_NM_TASK_DT
        ''' even though the wording overlaps.
        ''' </summary>
        Public Function ELM_NM_TASK_COPY_DT() As String
            Return m_oRes.m_saElmNmTaskCopyDt(m_oRes.pLang)
        End Function


        ' ポートデータ
        Private m_saElmNmPortDt() As String = New String() { _
            "ポートデータ", "Port Data" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Port Data'. PORT and ELM_NM_PORT_INFO return other port words
        ''' from their own arrays.
        ''' </summary>
        Public Function ELM_NM_PORT_DT() As String
            Return m_oRes.m_saElmNmPortDt(m_oRes.pLang)
        End Function


        ' タイマ
        Private m_saElmNmTimer() As String = New String() { _
            "タイマ", "Timer" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Timer'. ELM_NM_TMR_INFO adds 'Infomation' only through its
        ''' own stored string.
        ''' </summary>
        Public Function ELM_NM_TIMER() As String
            Return m_oRes.m_saElmNmTimer(m_oRes.pLang)
        End Function

        ' 外部割込み
        Private m_saElmNmExtInt() As String = New String() { _
            "外部割込み", "External Interrupt" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'External Interrupt'. The interrupt attribute words near
        ''' PF_ATTR_START_INTERRUPT are stored separately.
        ''' </summary>
        Public Function ELM_NM_EXT_INT() As String
            Return m_oRes.m_saElmNmExtInt(m_oRes.pLang)
        End Function

        ' モジュール
        Private m_saElmNmModule() As String = New String() { _
            "モジュール", "Module" _
            }
        ''' <summary>
        ''' With pLang 1 this returns the plain 'Module'. ELM_NM_FE_MODULE, ELM_PF_MODULE and
        ''' ELM_NM_EXT_MODULE read three more arrays.
        ''' </summary>
        Public Function ELM_NM_MODULE() As String
            Return m_oRes.m_saElmNmModule(m_oRes.pLang)
        End Function
        Private m_saElmNmFeModule() As String = New String() { _
            "機能モデル モジュール", "Feature Module" _
            }
        ''' <summary>
        ''' The Japanese entry has a space between its two words and is returned exactly as stored.
        ''' The English entry reads 'Feature Module'.
        ''' </summary>
        Public Function ELM_NM_FE_MODULE() As String
            Return m_oRes.m_saElmNmFeModule(m_oRes.pLang)
        End Function


        Private m_saElmPfModule() As String = New String() { _
            "プラットフォームモジュール", "Platform Module" _
            }
        ''' <summary>
        ''' This accessor lacks the NM infix used by its neighbours, yet it follows the same pLang
        ''' lookup and returns 'Platform Module' in English.
        ''' </summary>
        Public Function ELM_PF_MODULE() As String
            Return m_oRes.m_saElmPfModule(m_oRes.pLang)
        End Function

        Private m_saElmNmExtModule() As String = New String() { _
            "外部モジュール", "External Module" _
            }
        ''' <summary>
        ''' With pLang 1, m_saElmNmExtModule(1) gives 'External Module'.
        ''' </summary>
        Public Function ELM_NM_EXT_MODULE() As String
            Return m_oRes.m_saElmNmExtModule(m_oRes.pLang)
        End Function


        ' レジスタモデル
        Private m_saRegModel() As String = New String() { _
            "レジスタモデル", "Register Model" _
            }
        ''' <summary>
        ''' Differs from PF_REG_MODEL: this returns 'Register Model', while that one returns
        ''' 'Platform Register Model'.
        ''' </summary>
        Public Function REG_MODEL() As String
            Return m_oRes.m_saRegModel(m_oRes.pLang)
        End Function

        ' メイン
        Private m_saElmPfMain() As String = New String() { _
            "メイン", "Main" _
            }
        ''' <summary>
        ''' ELM_PF_MAIN returns 'Main', while ELM_NM_PF_MAIN further down returns 'PF Main'. The
        ''' near-identical names read different arrays.
        ''' </summary>
        Public Function ELM_PF_MAIN() As String
            Return m_oRes.m_saElmPfMain(m_oRes.pLang)
        End Function


        ''' <summary>
        ''' The five info captions (main, port, timer, external interrupt, module) each keep a
        ''' complete string. None is formed by joining a base word with an 'Infomation' suffix.
        ''' </summary>
        Private m_saElmNmMainInfo() As String = New String() { _
            "メイン情報", "Main Infomation" _
            }
        ''' <summary>
        ''' With pLang 1 this returns the English text stored at index 1 of m_saElmNmMainInfo,
        ''' unchanged.
        ''' </summary>
        Public Function ELM_NM_MAIN_INFO() As String
            Return m_oRes.m_saElmNmMainInfo(m_oRes.pLang)
        End Function

        Private m_saElmNmPortInfo() As String = New String() { _
            "ポート情報", "Port Infomation" _
            }
        Public Function ELM_NM_PORT_INFO() As String
            Return m_oRes.m_saElmNmPortInfo(m_oRes.pLang)
        End Function

        Private m_saElmNmTmrInfo() As String = New String() { _
            "タイマ情報", "Timer Infomation" _
            }
        Public Function ELM_NM_TMR_INFO() As String
            Return m_oRes.m_saElmNmTmrInfo(m_oRes.pLang)
        End Function

        Private m_saElmNmExtIntInfo() As String = New String() { _
            "外部割込み情報", "External-Interrupt Infomation" _
            }
        ''' <summary>
        ''' The English entry joins its first two words with a hyphen as stored. It is returned
        ''' without any formatting step.
        ''' </summary>
        Public Function ELM_NM_EXT_INT_INFO() As String
            Return m_oRes.m_saElmNmExtIntInfo(m_oRes.pLang)
        End Function

        Private m_saElmNmModuleInfo() As String = New String() { _
            "モジュール情報", "Module Infomation" _
            }
        Public Function ELM_NM_MODULE_INFO() As String
            Return m_oRes.m_saElmNmModuleInfo(m_oRes.pLang)
        End Function

        Private m_saElmNmPfMain() As String = New String() { _
            "PFメイン", "PF Main" _
            }
        ''' <summary>
        ''' Reads m_saElmNmPfMain. With pLang 1 the result is 'PF Main', not the 'Main' of
        ''' ELM_PF_MAIN.
        ''' </summary>
        Public Function ELM_NM_PF_MAIN() As String
            Return m_oRes.m_saElmNmPfMain(m_oRes.pLang)
        End Function

        ' ID
        Private m_saId() As String = New String() { _
            "ID", "ID" _
            }
        ''' <summary>
        ''' Both entries of m_saId are the same text, so the result does not change with pLang.
        ''' pLang is still checked against the two-entry bound.
        ''' </summary>
        Public Function ID() As String
            Return m_oRes.m_saId(m_oRes.pLang)
        End Function

        ' 名称
        Private m_saNm() As String = New String() { _
            "名称", "Name" _
            }
        ''' <summary>
        ''' The general field captions from here to NOTE (name, comment, description, feature,
        ''' detail, note) each return m_saX(pLang) of their own two-entry array.
        ''' </summary>
        Public Function NM() As String
            Return m_oRes.m_saNm(m_oRes.pLang)
        End Function

        ' コメント
        Private m_saComment() As String = New String() { _
            "コメント", "Comment" _
            }
        Public Function COMMENT() As String
            Return m_oRes.m_saComment(m_oRes.pLang)
        End Function

        ' 説明
        Private m_saDscn() As String = New String() { _
            "説明", "Description" _
            }
        Public Function DSCN() As String
            Return m_oRes.m_saDscn(m_oRes.pLang)
        End Function

        ' 機能
        Private m_saFeature() As String = New String() { _
            "機能", "Feature" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Feature'. FEA_MODEL and ELM_NM_REQ keep their longer feature
        ''' wordings elsewhere.
        ''' </summary>
        Public Function FEATURE() As String
            Return m_oRes.m_saFeature(m_oRes.pLang)
        End Function

        ' 詳細
        Private m_saDetail() As String = New String() { _
            "詳細", "Detail" _
            }
        Public Function DETAIL() As String
            Return m_oRes.m_saDetail(m_oRes.pLang)
        End Function

        ' 備考
        Private m_saNote() As String = New String() { _
            "備考", "Note" _
            }
        Public Function NOTE() As String
            Return m_oRes.m_saNote(m_oRes.pLang)
        End Function

        ' 種類
        Private m_saKind() As String = New String() { _
             "種類", "Kind" _
             }
        ''' <summary>
        ''' With pLang 1 this returns 'Kind'. DATA_KIND returns 'Data kind' from a separate array
        ''' instead of prefixing this word.
        ''' </summary>
        Public Function KIND() As String
            Return m_oRes.m_saKind(m_oRes.pLang)
        End Function

        ' データ種別
        Private m_saDataKind() As String = New String() { _
            "データ種別", "Data kind" _
            }
        Public Function DATA_KIND() As String
            Return m_oRes.m_saDataKind(m_oRes.pLang)
        End Function

        ' 値
        Private m_saValue() As String = New String() { _
            "値", "Value" _
            }
        ''' <summary>
        ''' With pLang 1, m_saValue(1) gives 'Value'. DEFAULT_VALUE and VAL_DEF hold their own
        ''' variants.
        ''' </summary>
        Public Function VALUE() As String
            Return m_oRes.m_saValue(m_oRes.pLang)
        End Function

        ' 初期値
        Private m_saDefault() As String = New String() { _
            "初期値", "Default" _
            }
        ''' <summary>
        ''' Reads m_saDefault. Its English text 'Default' is the same as the English text
        ''' PF_ATTR_PRESCRIBED_VAL_INTERRUPT returns, while the Japanese entries differ.
        ''' </summary>
        Public Function DEFAULT_VALUE() As String
            Return m_oRes.m_saDefault(m_oRes.pLang)
        End Function

        ' 型
        Private m_saDataType() As String = New String() { _
            "型", "Type" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Type'.
        ''' </summary>
        Public Function DATA_TYPE() As String
            Return m_oRes.m_saDataType(m_oRes.pLang)
        End Function

        ' Ａｒｇ
        Private m_saArg() As String = New String() { _
           "引数", "Arg" _
           }
        ''' <summary>
        ''' With pLang 1 this returns 'Arg'.
        ''' </summary>
        Public Function ARG() As String
            Return m_oRes.m_saArg(m_oRes.pLang)
        End Function


        ' Data
        Private m_saData() As String = New String() { _
           "データ", "Data" _
           }
        ''' <summary>
        ''' This is the third array holding the 'Data' pair, after ELM_NM_DT and ELM_NM_DATA_ELM. It
        ''' is looked up independently.
        ''' </summary>
        Public Function DATA() As String
            Return m_oRes.m_saData(m_oRes.pLang)
        End Function

        ' I/O
        Private m_saIo() As String = New String() { _
            "入出力", "I/O" _
            }

        ''' <summary>
        ''' IO, INPUT and OUTPUT are looked up independently. IO does not combine the other two; its
        ''' English entry is the stored 'I/O'.
        ''' </summary>
        Public Function IO() As String
            Return m_oRes.m_saIo(m_oRes.pLang)
        End Function

        ' 入力
        Private m_saInput() As String = New String() { _
           "入力", "Input" _
           }

        Public Function INPUT() As String
            Return m_oRes.m_saInput(m_oRes.pLang)
        End Function

        ' 出力
        Private m_saOutput() As String = New String() { _
            "出力", "Output" _
            }

        Public Function OUTPUT() As String
            Return m_oRes.m_saOutput(m_oRes.pLang)
        End Function


        ' 前属性
        Private m_saPreAttr() As String = New String() { _
            "前属性", "Pre Attrib." _
            }
        ''' <summary>
        ''' PRE_ATTR and POST_ATTR return the abbreviated English forms 'Pre Attrib.' and 'Post
        ''' Attrib.' exactly as stored.
        ''' </summary>
        Public Function PRE_ATTR() As String
            Return m_oRes.m_saPreAttr(m_oRes.pLang)
        End Function

        ' 後属性
        Private m_saPostAttr() As String = New String() { _
            "後属性", "Post Attrib." _
            }
        Public Function POST_ATTR() As String
            Return m_oRes.m_saPostAttr(m_oRes.pLang)
        End Function


        ' 記号
        Private m_saSymbol() As String = New String() { _
            "シンボル", "Symbol" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Symbol'. SYMBOL_IO stores its own 'I/O Symbol' rather than
        ''' prefixing this word.
        ''' </summary>
        Public Function SYMBOL() As String
            Return m_oRes.m_saSymbol(m_oRes.pLang)
        End Function

        ' I/O 記号
        Private m_saSymbolIo() As String = New String() { _
            "I/O シンボル", "I/O Symbol" _
            }
        Public Function SYMBOL_IO() As String
            Return m_oRes.m_saSymbolIo(m_oRes.pLang)
        End Function

        ' 遅延
        Private m_saDelay() As String = New String() { _
            "ディレイ", "Delay" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Delay'. DELAY_SET and DELAY_UNIT hold complete phrases in
        ''' their own arrays.
        ''' </summary>
        Public Function DELAY() As String
            Return m_oRes.m_saDelay(m_oRes.pLang)
        End Function

        ' 遅延カウント設定
        Private m_saDelaySet() As String = New String() { _
            "ディレイカウント設定", "Delay Count Setting" _
            }
        Public Function DELAY_SET() As String
            Return m_oRes.m_saDelaySet(m_oRes.pLang)
        End Function


        ' 遅延単位
        Private m_saDelayUnit() As String = New String() { _
            "ディレイ単位", "Unit of delay" _
            }
        ''' <summary>
        ''' With pLang 1, m_saDelayUnit(1) gives 'Unit of delay'.
        ''' </summary>
        Public Function DELAY_UNIT() As String
            Return m_oRes.m_saDelayUnit(m_oRes.pLang)
        End Function

        ' ディレイ / 分周 / オフセット
        Private m_saDelayFreqOfst() As String = New String() { _
            "ディレイ / 分周 / オフセット", "Delay / Frequency / Offset" _
            }
        ''' <summary>
        ''' Reads m_saDelayFreqOfst. Its three terms joined by ' / ' are one stored string, not
        ''' built from DELAY, TASK_ATTR_FREQ_DIV and TASK_ATTR_OFFSET.
        ''' </summary>
        Public Function DELAY_FREQ_OSFT() As String
            Return m_oRes.m_saDelayFreqOfst(m_oRes.pLang)
        End Function


        ' ポート
        Private m_saPort() As String = New String() { _
            "ポート", "Port" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Port'.
        ''' </summary>
        Public Function PORT() As String
            Return m_oRes.m_saPort(m_oRes.pLang)
        End Function

        ' レコード
        Private m_saRecord() As String = New String() { _
            "レコード", "Record" _
            }
        Public Function RECORD() As String
            Return m_oRes.m_saRecord(m_oRes.pLang)
        End Function

        ' 呼出形式
        Private m_saCallFormat() As String = New String() { _
            "呼出形式", "Call Format" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Call Format'. CALL_PF and CALLED_BY_PF hold the related call
        ''' wording separately.
        ''' </summary>
        Public Function CALL_FORMAT() As String
            Return m_oRes.m_saCallFormat(m_oRes.pLang)
        End Function

        ' インターバル
        Private m_saInterval() As String = New String() { _
            "インターバル", "Interval" _
            }
        ''' <summary>
        ''' INTERVAL and INTERVAL_UNIT read separate arrays. With pLang 1 they give 'Interval' and
        ''' 'Interval Unit'.
        ''' </summary>
        Public Function INTERVAL() As String
            Return m_oRes.m_saInterval(m_oRes.pLang)
        End Function

        ' インターバル単位
        Private m_saIntervalUnit() As String = New String() { _
            "インターバル単位", "Interval Unit" _
            }
        Public Function INTERVAL_UNIT() As String
            Return m_oRes.m_saIntervalUnit(m_oRes.pLang)
        End Function

        ' 条件
        Private m_saCondition() As String = New String() { _
            "条件", "Condition" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Condition'. COND_PTTRN, INVOKE_COND and EXIT_COND each store
        ''' a full phrase.
        ''' </summary>
        Public Function CONDITION() As String
            Return m_oRes.m_saCondition(m_oRes.pLang)
        End Function


        ' 条件パターン
        Private m_saCondPttrn() As String = New String() { _
            "条件パターン", "Condition Pattern" _
            }
        Public Function COND_PTTRN() As String
            Return m_oRes.m_saCondPttrn(m_oRes.pLang)
        End Function

        ' 処理
        Private m_saProceccing() As String = New String() { _
            "処理", "Processing" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Processing', read from m_saProceccing; the field and accessor
        ''' share that spelling.
        ''' </summary>
        Public Function PROCECCING() As String
            Return m_oRes.m_saProceccing(m_oRes.pLang)
        End Function

        ' 処理コード
        Private m_saProceccingCode() As String = New String() { _
            "処理コード", "Processing Code" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Processing Code'. It is separate from PROCECCING's array.
        ''' </summary>
        Public Function PROCECCING_CODE() As String
            Return m_oRes.m_saProceccingCode(m_oRes.pLang)
        End Function

        ' システムディレイ機能によって生成される技術タスクの説明
        Private m_saDlyDscn() As String = New String() { _
            "", "" _
            }
        ''' <summary>
        ''' Unlike the fixed accessors, this one fills its array on each call. Both entries are
        ''' overwritten with text built around v_sCnt, then the entry at pLang is returned. For
        ''' v_sCnt "5", pLang 1 returns 'Wait for 5 count'. The same concatenation puts the Japanese
        ''' count text in index 0.
        ''' </summary>
        Public Function DLY_DSCN(ByVal v_sCnt As String) As String
            With m_oRes
                ' Writing both entries keeps the two languages matched to the same count after
                ' each call. The array keeps the last call's text until the next call overwrites
                ' it.
                .m_saDlyDscn(0) = v_sCnt & " カウント待ち"
                .m_saDlyDscn(1) = "Wait for " & v_sCnt & " count"
            End With
            ' The read goes through m_oRes, the same shared array the With block just filled, so
            ' the value returned is the one built from this call's v_sCnt.
            Return m_oRes.m_saDlyDscn(m_oRes.pLang)
        End Function

        ' ポーリング
        Private m_saPolling() As String = New String() { _
            "ポーリング", "Polling" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Polling'.
        ''' </summary>
        Public Function POLLING() As String
            Return m_oRes.m_saPolling(m_oRes.pLang)
        End Function

        ' マクロ名
        Private m_saMacroNm() As String = New String() { _
            "マクロ名", "Macro Name" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Macro Name'. REPLACE_MACRO and REP_INSIDE_MACRO hold other
        ''' macro captions.
        ''' </summary>
        Public Function MACRO_NM() As String
            Return m_oRes.m_saMacroNm(m_oRes.pLang)
        End Function

        ' 入力元
        Private m_saDtInputOrig() As String = New String() { _
            "入力元", "Input From" _
            }
        ''' <summary>
        ''' Reads m_saDtInputOrig, whose name differs from the accessor. With pLang 1 the result is
        ''' 'Input From'.
        ''' </summary>
        Public Function DT_ATTR_INPUT_FROM() As String
            Return m_oRes.m_saDtInputOrig(m_oRes.pLang)
        End Function

        ' 出力先
        Private m_saDtOutputTo() As String = New String() { _
            "出力先", "Output To" _
            }
        ''' <summary>
        ''' With pLang 1, m_saDtOutputTo(1) gives 'Output To'.
        ''' </summary>
        Public Function DT_ATTR_OUTPUT_TO() As String
            Return m_oRes.m_saDtOutputTo(m_oRes.pLang)
        End Function


        ' イベント発生
        Private m_saEventRaise() As String = New String() { _
            "イベント発行", "Event Raise" _
            }
        ''' <summary>
        ''' Reads m_saEventRaise. With pLang 1 the result is 'Event Raise'.
        ''' </summary>
        Public Function DT_ATTR_EVNT_RAISE() As String
            Return m_oRes.m_saEventRaise(m_oRes.pLang)
        End Function

        ' イベントチェック
        Private m_saDtAttrEvntChk() As String = New String() { _
            "イベントチェック", "Event check" _
            }
        ''' <summary>
        ''' DT_ATTR_EVNT_CHK and DT_ATTR_EVNT_CLR return 'Event check' and 'Event clear' from two
        ''' arrays.
        ''' </summary>
        Public Function DT_ATTR_EVNT_CHK() As String
            Return m_oRes.m_saDtAttrEvntChk(m_oRes.pLang)
        End Function

        ' イベントクリア
        Private m_saDtAttrEvntClr() As String = New String() { _
            "イベントクリア", "Event clear" _
            }
        Public Function DT_ATTR_EVNT_CLR() As String
            Return m_oRes.m_saDtAttrEvntClr(m_oRes.pLang)
        End Function

        ' イベントチェック / クリア
        Private m_saDtAttrEvntChkOrClr() As String = New String() { _
            "イベント チェック / クリア", "Event check / clear" _
            }
        ''' <summary>
        ''' The combined check/clear label is its own stored string. It is not built from
        ''' DT_ATTR_EVNT_CHK and DT_ATTR_EVNT_CLR, so editing those two leaves it unchanged.
        ''' </summary>
        Public Function DT_ATTR_EVNT_CHK_OR_CLR() As String
            Return m_oRes.m_saDtAttrEvntChkOrClr(m_oRes.pLang)
        End Function

        ' イベントアクセス
        Private m_saEvntAccess() As String = New String() { _
            "イベントアクセス", "Event Access" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Event Access'.
        ''' </summary>
        Public Function EVNT_ACCESS() As String
            Return m_oRes.m_saEvntAccess(m_oRes.pLang)
        End Function

        ' 始点
        Private m_saPrAttrOrigPnt() As String = New String() { _
           "始点", "Start state" _
           }
        ''' <summary>
        ''' PR_ATTR_ORIG_PNT and PR_ATTR_END_PNT return 'Start state' and 'End State' in English,
        ''' each as stored.
        ''' </summary>
        Public Function PR_ATTR_ORIG_PNT() As String
            Return m_oRes.m_saPrAttrOrigPnt(m_oRes.pLang)
        End Function


        ' 終点
        Private m_saPrAttrEndPnt() As String = New String() { _
           "終点", "End State" _
           }
        Public Function PR_ATTR_END_PNT() As String
            Return m_oRes.m_saPrAttrEndPnt(m_oRes.pLang)
        End Function


        ' プロセス起動タイミング
        Private m_saPrAttrInvokeTiming() As String = New String() { _
            "起動タイミング", "Invocation timing" _
            }
        ''' <summary>
        ''' Reads m_saPrAttrInvokeTiming. With pLang 1 the result is 'Invocation timing'.
        ''' INVOKE_COND returns a different invocation phrase.
        ''' </summary>
        Public Function PR_ATTR_INVOKE_TIMING() As String
            Return m_oRes.m_saPrAttrInvokeTiming(m_oRes.pLang)
        End Function

        ' トリガ
        Private m_saTaskAttrTrigger() As String = New String() { _
            "トリガ", "Trigger" _
            }
        ''' <summary>
        ''' TASK_ATTR_TRIGGER and TASK_ATTR_TRIGGER_DRIVEN read separate arrays. With pLang 1 they
        ''' give 'Trigger' and 'Trigger Driven'.
        ''' </summary>
        Public Function TASK_ATTR_TRIGGER() As String
            Return m_oRes.m_saTaskAttrTrigger(m_oRes.pLang)
        End Function

        ' トリガ駆動
        Private m_saTaskAttrTriggerDriven() As String = New String() { _
            "トリガ駆動", "Trigger Driven" _
            }
        Public Function TASK_ATTR_TRIGGER_DRIVEN() As String
            Return m_oRes.m_saTaskAttrTriggerDriven(m_oRes.pLang)
        End Function

        ' タイミング要素
        Private m_saTaskAttrTimingElm() As String = New String() { _
            "タイミング要素", "Timing Element" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Timing Element'.
        ''' </summary>
        Public Function TASK_ATTR_TIMING_ELM() As String
            Return m_oRes.m_saTaskAttrTimingElm(m_oRes.pLang)
        End Function

        ' タイミング
        Private m_saTaskAttrTimingKind() As String = New String() { _
            "タイミング", "Timing" _
            }
        ''' <summary>
        ''' Reads m_saTaskAttrTimingKind, whose English entry is just 'Timing'. The word 'kind' is
        ''' not part of the stored text.
        ''' </summary>
        Public Function TASK_ATTR_TIMING_KIND() As String
            Return m_oRes.m_saTaskAttrTimingKind(m_oRes.pLang)
        End Function


        ' 分周
        Private m_saTaskAttrFreqDiv() As String = New String() { _
            "分周", "Frequency Dividing" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Frequency Dividing'.
        ''' </summary>
        Public Function TASK_ATTR_FREQ_DIV() As String
            Return m_oRes.m_saTaskAttrFreqDiv(m_oRes.pLang)
        End Function

        ' オフセット
        Private m_saTaskAttrOffSet() As String = New String() { _
            "オフセット", "Offset" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Offset'.
        ''' </summary>
        Public Function TASK_ATTR_OFFSET() As String
            Return m_oRes.m_saTaskAttrOffSet(m_oRes.pLang)
        End Function


        ' 応答時間
        Private m_saTaskAttrResTime() As String = New String() { _
            "応答時間", "Response Time" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Response Time'.
        ''' </summary>
        Public Function TASK_ATTR_RES_TIME() As String
            Return m_oRes.m_saTaskAttrResTime(m_oRes.pLang)
        End Function


        ' タスク間
        Private m_saTaskAttrInterTask() As String = New String() { _
            "タスク間", "Inter-task" _
            }
        ''' <summary>
        ''' TASK_ATTR_INTER_TASK and TASK_ATTR_IN_TASK form a pair from two arrays. With pLang 1
        ''' they give 'Inter-task' and 'In task'.
        ''' </summary>
        Public Function TASK_ATTR_INTER_TASK() As String
            Return m_oRes.m_saTaskAttrInterTask(m_oRes.pLang)
        End Function


        ' タスク内
        Private m_saTaskAttrInTask() As String = New String() { _
            "タスク内", "In task" _
            }
        Public Function TASK_ATTR_IN_TASK() As String
            Return m_oRes.m_saTaskAttrInTask(m_oRes.pLang)
        End Function


        Private m_saResidentTask() As String = New String() { _
            "常駐タスク", "Resident Task" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Resident Task'.
        ''' </summary>
        Public Function RESIDENT_TASK() As String
            Return m_oRes.m_saResidentTask(m_oRes.pLang)
        End Function


        ' マウスイベントタスク
        Private m_saTaskMouse() As String = New String() { _
            "マウスイベントタスク", "Mouse Event Task" _
            }
        ''' <summary>
        ''' TASK_MOUSE and TASK_KEY return 'Mouse Event Task' and 'Key Event Task'. Each is a full
        ''' phrase rather than a word joined with ELM_NM_TASK.
        ''' </summary>
        Public Function TASK_MOUSE() As String
            Return m_oRes.m_saTaskMouse(m_oRes.pLang)
        End Function


        ' キーイベントタスク
        Private m_saTaskKey() As String = New String() { _
            "キーイベントタスク", "Key Event Task" _
            }
        Public Function TASK_KEY() As String
            Return m_oRes.m_saTaskKey(m_oRes.pLang)
        End Function


        ' データ属性　レジスタ
        Private m_saPfAttrRegister() As String = New String() { _
            "レジスタ", "Register" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Register'. REG_MODEL and PF_REG_MODEL store longer register
        ''' phrases separately.
        ''' </summary>
        Public Function PF_ATTR_REG() As String
            Return m_oRes.m_saPfAttrRegister(m_oRes.pLang)
        End Function

        ' プロセス属性 初期化
        Private m_saPfAttrInitialization() As String = New String() { _
            "初期化", "Initialization" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Initialization'.
        ''' </summary>
        Public Function PF_ATTR_INITIALIZATION() As String
            Return m_oRes.m_saPfAttrInitialization(m_oRes.pLang)
        End Function

        ' データ属性　外部データリンク
        Private m_saPfAttrExtLink() As String = New String() { _
            "外部データリンク", "External Data Link" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'External Data Link'.
        ''' </summary>
        Public Function PF_ATTR_EXT_LINK() As String
            Return m_oRes.m_saPfAttrExtLink(m_oRes.pLang)
        End Function

        ' データ属性 アクセス
        Private m_saPfAttrAccess() As String = New String() { _
            "アクセス", "Access" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Access'. EVNT_ACCESS stores 'Event Access' on its own.
        ''' </summary>
        Public Function PF_ATTR_ACCESS() As String
            Return m_oRes.m_saPfAttrAccess(m_oRes.pLang)
        End Function

        ' データ属性 設定値
        Private m_saPfAttrSetValue() As String = New String() { _
            "設定値", "Settings" _
            }
        ''' <summary>
        ''' PF_ATTR_SET_VALUE and PF_ATTR_SETTING both return 'Settings' for pLang 1, while their
        ''' Japanese entries differ. An English display therefore shows the same word for both.
        ''' </summary>
        Public Function PF_ATTR_SET_VALUE() As String
            Return m_oRes.m_saPfAttrSetValue(m_oRes.pLang)
        End Function

        ' データ属性　設定パターン
        Private m_saPfAttrSetting() As String = New String() { _
            "設定パターン", "Settings" _
            }
        Public Function PF_ATTR_SETTING() As String
            Return m_oRes.m_saPfAttrSetting(m_oRes.pLang)
        End Function


        ' プロセス属性 フラグ起動
        Private m_saPfAttrStartFlag() As String = New String() { _
            "フラグ起動", "Invoke by flag" _
            }
        ''' <summary>
        ''' PF_ATTR_START_FLAG and PF_ATTR_START_INTERRUPT return 'Invoke by flag' and 'Invoke by
        ''' interrupt' from separate arrays.
        ''' </summary>
        Public Function PF_ATTR_START_FLAG() As String
            Return m_oRes.m_saPfAttrStartFlag(m_oRes.pLang)
        End Function


        ' プロセス属性　割込み起動
        Private m_saPfAttrStartInterrpt() As String = New String() { _
            "割込み起動", "Invoke by interrupt" _
            }
        Public Function PF_ATTR_START_INTERRUPT() As String
            Return m_oRes.m_saPfAttrStartInterrpt(m_oRes.pLang)
        End Function


        ' プロセス属性　割込み規定値
        Private m_saPfAttrPrescribedValInterrpt() As String = New String() { _
            "割込み規定値", "Default" _
            }
        ''' <summary>
        ''' Reads m_saPfAttrPrescribedValInterrpt. With pLang 1 the result is the stored 'Default',
        ''' the same English text as DEFAULT_VALUE.
        ''' </summary>
        Public Function PF_ATTR_PRESCRIBED_VAL_INTERRUPT() As String
            Return m_oRes.m_saPfAttrPrescribedValInterrpt(m_oRes.pLang)
        End Function


        ' プロセス属性　割込み処理
        Private m_saPfAttrInterrptHandling() As String = New String() { _
            "割込み処理", "Interrupt handling" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Interrupt handling'.
        ''' </summary>
        Public Function PF_ATTR_INTERRUPT_HANDLING() As String
            Return m_oRes.m_saPfAttrInterrptHandling(m_oRes.pLang)
        End Function


        ' プロセス属性　ピンNo
        Private m_saPfAttrPinNo() As String = New String() { _
            "ピンNo", "Pin No" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Pin No'.
        ''' </summary>
        Public Function PF_ATTR_PIN_NO() As String
            Return m_oRes.m_saPfAttrPinNo(m_oRes.pLang)
        End Function


        ' マクロライズ
        '「共通コード」選択時文字列
        Private m_saEtcCommonCode() As String = New String() { _
            "共通コード", "Common Code" _
            }
        ''' <summary>
        ''' With pLang 1, m_saEtcCommonCode(1) gives 'Common Code'.
        ''' </summary>
        Public Function ETC_COMMON_CODE() As String
            Return m_oRes.m_saEtcCommonCode(m_oRes.pLang)
        End Function

        '割込み優先度設定値
        Private m_saIntPriorityLvl() As String = New String() { _
            "割込み優先度レベル", "Interrupt Priority Level" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Interrupt Priority Level'.
        ''' </summary>
        Public Function INT_PRIORITY_LVL() As String
            Return m_oRes.m_saIntPriorityLvl(m_oRes.pLang)
        End Function


        ' 「パラメータ無し」選択時文字列
        Private m_saEtcNoParam() As String = New String() { _
            "パラメータ無し", "No Parameter" _
            }
        ''' <summary>
        ''' ETC_NO_PARAM, ETC_ONLY_HIGH_AND_LOW and ETC_NUMERIC_VAL return 'No Parameter', 'High /
        ''' Low' and 'Numeric value' for pLang 1. Each comes from its own array.
        ''' </summary>
        Public Function ETC_NO_PARAM() As String
            Return m_oRes.m_saEtcNoParam(m_oRes.pLang)
        End Function

        ' 「高低のみ」選択時文字列
        Private m_saEtcOnlyHighAndLow() As String = New String() { _
            "高低のみ", "High / Low" _
            }
        Public Function ETC_ONLY_HIGH_AND_LOW() As String
            Return m_oRes.m_saEtcOnlyHighAndLow(m_oRes.pLang)
        End Function

        ' 「数値指定」選択時文字列
        Private m_saEtcSpecifiedVal() As String = New String() { _
            "数値指定", "Numeric value" _
            }
        ''' <summary>
        ''' Reads m_saEtcSpecifiedVal, whose name differs from the accessor name.
        ''' </summary>
        Public Function ETC_NUMERIC_VAL() As String
            Return m_oRes.m_saEtcSpecifiedVal(m_oRes.pLang)
        End Function

        ' イベントの操作
        Private m_saEtcEvntOpe() As String = New String() { _
            "イベントの操作", "Event Operation" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Event Operation'.
        ''' </summary>
        Public Function ETC_EVENT_OPERATIONS() As String
            Return m_oRes.m_saEtcEvntOpe(m_oRes.pLang)
        End Function

        ' 選択候補
        Private m_saChoices() As String = New String() { _
            "選択候補", "Choices" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Choices'.
        ''' </summary>
        Public Function ETC_CHOICES() As String
            Return m_oRes.m_saChoices(m_oRes.pLang)
        End Function


        ' 周辺機能初期化後処理
        Private m_saEtcProcAfterPeripheralInit() As String = New String() { _
            "周辺機能初期化後処理", "Process After Peripheral initialization " _
            }
        ''' <summary>
        ''' Reads m_saEtcProcAfterPeripheralInit. The accessor name is spelled differently from the
        ''' field, so search by the field when editing the text.
        ''' </summary>
        Public Function ETC_PROC_AFTER_PEROPHERAL_INIT() As String
            Return m_oRes.m_saEtcProcAfterPeripheralInit(m_oRes.pLang)
        End Function


        ' パラメータで置換するマクロ関連
        Private m_saReplaceMacro() As String = New String() { _
            "パラメータで置換するマクロ", "Replacement Macro by Parameter" _
          }
        ''' <summary>
        ''' With pLang 1 this returns 'Replacement Macro by Parameter'.
        ''' </summary>
        Public Function REPLACE_MACRO() As String
            Return m_oRes.m_saReplaceMacro(m_oRes.pLang)
        End Function
        Private m_saFuncDef() As String = New String() { _
            "関数定義", "Function Definition" _
            }
        ''' <summary>
        ''' FUNC_DEF, FUNC_NM and VAL_DEF read three separate arrays. With pLang 1, FUNC_NM returns
        ''' 'Function'.
        ''' </summary>
        Public Function FUNC_DEF() As String
            Return m_oRes.m_saFuncDef(m_oRes.pLang)
        End Function
        Private m_saFuncNm() As String = New String() { _
            "関数名", "Function" _
            }
        Public Function FUNC_NM() As String
            Return m_oRes.m_saFuncNm(m_oRes.pLang)
        End Function
        Private m_saValDef() As String = New String() { _
            "値定義", "Value Definition" _
            }
        Public Function VAL_DEF() As String
            Return m_oRes.m_saValDef(m_oRes.pLang)
        End Function
        Private m_saReadDefFile() As String = New String() { _
            "定義ファイル読込", "Read definition file" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Read definition file'.
        ''' </summary>
        Public Function READ_DEF_FILE() As String
            Return m_oRes.m_saReadDefFile(m_oRes.pLang)
        End Function

        ' タスクの種類
        Private m_saEventPrc() As String = New String() { _
            "イベント駆動プロセス", "Event Driven Process" _
            }
        ''' <summary>
        ''' EVENT_PRC and LOOP_PRC return 'Event Driven Process' and 'Loop Process' from two
        ''' independent arrays.
        ''' </summary>
        Public Function EVENT_PRC() As String
            Return m_oRes.m_saEventPrc(m_oRes.pLang)
        End Function

        Private m_saLoopPrc() As String = New String() { _
            "ループプロセス", "Loop Process" _
            }
        Public Function LOOP_PRC() As String
            Return m_oRes.m_saLoopPrc(m_oRes.pLang)
        End Function

        Private m_saInvokeCond() As String = New String() { _
            "起動条件", "Invocation Condition" _
            }
        ''' <summary>
        ''' INVOKE_COND and EXIT_COND return 'Invocation Condition' and 'Exit Condition'. They do
        ''' not reuse CONDITION.
        ''' </summary>
        Public Function INVOKE_COND() As String
            Return m_oRes.m_saInvokeCond(m_oRes.pLang)
        End Function

        Private m_saExitCond() As String = New String() { _
            "終了条件", "Exit Condition" _
            }
        Public Function EXIT_COND() As String
            Return m_oRes.m_saExitCond(m_oRes.pLang)
        End Function

        Private m_saEventSpecified() As String = New String() { _
            "イベント指定", "By Event" _
            }
        ''' <summary>
        ''' EVENT_SPECIFIED and CODE_SPECIFIED return 'By Event' and 'By Code' in English.
        ''' </summary>
        Public Function EVENT_SPECIFIED() As String
            Return m_oRes.m_saEventSpecified(m_oRes.pLang)
        End Function

        Private m_saCodeSpecified() As String = New String() { _
            "コード指定", "By Code" _
            }
        Public Function CODE_SPECIFIED() As String
            Return m_oRes.m_saCodeSpecified(m_oRes.pLang)
        End Function

        Private m_saChildData() As String = New String() { _
            "子データ", "Child Data" _
            }
        ''' <summary>
        ''' With pLang 1 this returns 'Child Data'.
        ''' </summary>
        Public Function CHILD_DATA() As String
            Return m_oRes.m_saChildData(m_oRes.pLang)
        End Function

        Private m_saCallPf() As String = New String() { _
            "PF関数を呼出", "Call PF Function" _
            }
        ''' <summary>
        ''' CALL_PF and CALLED_BY_PF return 'Call PF Function' and 'Called by PF Function', each
        ''' stored whole.
        ''' </summary>
        Public Function CALL_PF() As String
            Return m_oRes.m_saCallPf(m_oRes.pLang)
        End Function

        Private m_saCalledByPf() As String = New String() { _
            "PF関数から呼出", "Called by PF Function" _
            }
        Public Function CALLED_BY_PF() As String
            Return m_oRes.m_saCalledByPf(m_oRes.pLang)
        End Function

        Private m_saIntEna() As String = New String() { _
            "割込み許可", "Enable Interrupt" _
            }
        ''' <summary>
        ''' INT_ENA and INT_DIS return 'Enable Interrupt' and 'Disable Interrupt' from two arrays.
        ''' </summary>
        Public Function INT_ENA() As String
            Return m_oRes.m_saIntEna(m_oRes.pLang)
        End Function

        Private m_saIntDis() As String = New String() { _
            "割込み禁止", "Disable Interrupt" _
            }
        Public Function INT_DIS() As String
            Return m_oRes.m_saIntDis(m_oRes.pLang)
        End Function


        Private m_saRepIntsideMacro() As String = New String() { _
"要素内置換", "Inside" _
}
        ''' <summary>
        ''' Reads m_saRepIntsideMacro, whose spelling differs from the accessor name. With pLang 1
        ''' it returns 'Inside'.
        ''' </summary>
        Public Function REP_INSIDE_MACRO() As String
            Return m_oRes.m_saRepIntsideMacro(m_oRes.pLang)
        End Function
        '属性用語句

        ' 矢印の形状
        Private m_saArwDefShapeMode() As String = New String() { _
            "チャート矢印の形状", "Shape of arrow in chart" _
            }
        ''' <summary>
        ''' This is a ReadOnly property rather than a function, so callers read it without
        ''' parentheses. The lookup is the same pLang index on the shared instance's array.
        ''' </summary>
        Public ReadOnly Property ARW_DEF_SHAPE_MODE() As String
            Get
                Return m_oRes.m_saArwDefShapeMode(m_oRes.pLang)
            End Get
        End Property

        ' プライベートコンストラクタ
        Private Sub New()
        End Sub

    End Class

End Namespace
