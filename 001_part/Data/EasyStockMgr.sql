-- EasyStockMgr: the database the warehouse program (EasyStockMgr.exe) and the designer start on.
-- One plain T-SQL script (SQL Server's dialect, as the SQL Server stand-in in stubs/SqlServer runs it):
--   1. the tables, views, function, triggers and procedure that the project's files read or write, with the
--      columns their SQL and their row reads use;
--   2. the first rows of a fresh database: the administrator user and the super-user group, the open period,
--      the menu rows of the warehouse program's own commands, and the definitions the program's code names (its
--      basic-data classes, bills, custom data, public values, month-end right and its own account set).
-- The build copies this file to <program folder>/Data/EasyStockMgr, the backup file that EasyUser.InstallDB
-- restores ("restore database EasyStockMgr from disk=...\Data\EasyStockMgr"): the stand-in's RESTORE takes a
-- backup file that is a SQL script and runs it into the new database.
-- Administrator of a fresh database: user "admin", password "admin" (stored as Cryptogram("admin") = "injcf").
-- Permission lists (F...Users columns) hold user IDs before a ';' and group IDs after it, comma-separated.
-- Further design data (bill templates, basic-data classes, reports, print formats) is made with the designer.

-- ---------------------------------------------------------------- system, design and rights tables
CREATE TABLE t_AccountInfo (
    FCode nvarchar(50),
    FComment nvarchar(max),
    FConnectType int,
    FDBName nvarchar(255),
    FDBPWD nvarchar(255),
    FDBServerName nvarchar(255),
    FDBUserName nvarchar(255),
    FDisabled bit,
    FEndDate datetime,
    FID int,
    FIndex int,
    FName nvarchar(255),
    FStartDate datetime,
    FVersion nvarchar(50)
)
GO
CREATE TABLE t_AlertData (
    FDefinitionID int,
    FID int
)
GO
CREATE TABLE t_AlertDefinition (
    FDocPackID nvarchar(50),
    FID int,
    FName nvarchar(255),
    FProcessType int
)
GO
CREATE TABLE t_bill_relsyn (
    FSrcBillType nvarchar(50),
    FSrcRelField nvarchar(50),
    FTagBillType nvarchar(50),
    FTagRelField nvarchar(50),
    FSrcCheckLevel int,
    FTagAutoCheck bit,
    FTagCheckLevel int,
    FTagAutoDisable bit,
    FTagAutoDele bit,
    FTagNoFreeEdit bit,
    FTagNoFreeCheck bit,
    FTagNoFreeDisable bit,
    FTagNoFreeDele bit,
    FComment nvarchar(max),
    FIndex int,
    FActive bit
)
GO
CREATE TABLE t_CustomFunctions (
    FID int,
    FParentID int,
    FCode nvarchar(50),
    FName nvarchar(50),
    FIsFunction bit,
    FIndex int,
    FAbleUsers nvarchar(255)
)
GO
CREATE TABLE t_CustomTable (
    FTableID int,
    FSystemID int,
    FParentID int,
    FSQLTableName nvarchar(50),
    FIndex int,
    FComment nvarchar(255),
    FActCreate bit,
    FActCopyData bit,
    FActDeleteData bit,
    FActMoveDataFilter nvarchar(255)
)
GO
CREATE TABLE t_CustomTableField (
    FTableID int,
    FIndex int,
    FName nvarchar(50),
    FSQLColumnName nvarchar(50),
    FDataType nvarchar(50),
    FSize nvarchar(50),
    FSrcTable nvarchar(50),
    FSrcField nvarchar(50),
    FSrcFilter nvarchar(50),
    FDBKey bit,
    FDefault nvarchar(255),
    FAllowNull bit,
    FComment nvarchar(255)
)
GO
CREATE TABLE t_DBExecuteErrLog (
    FCommandText nvarchar(255),
    FDatetime datetime,
    FMachine nvarchar(255),
    FMessage nvarchar(max),
    FSource nvarchar(255)
)
GO
CREATE TABLE t_DBExecuteLog (
    FCommandText nvarchar(255),
    FDatetime datetime,
    FMachine nvarchar(255)
)
GO
CREATE TABLE t_DBKey (
    FCode nvarchar(50),
    FFieldName nvarchar(255) NOT NULL,
    FFieldType int,
    FFormat nvarchar(255),
    FMaxKey nvarchar(50),
    FTableName nvarchar(255) NOT NULL,
    CONSTRAINT PK_t_DBKey PRIMARY KEY (FTableName,FFieldName)
)
GO
CREATE TABLE t_DBSource (
    FActive bit,
    FDBName nvarchar(255),
    FDBPWD nvarchar(255),
    FDBType int,
    FDBUser nvarchar(255),
    FIndex int,
    FServerName nvarchar(255),
    FSQLConnectType int,
    FSystemCode nvarchar(255),
    FSystemID int,
    FSystemName nvarchar(255)
)
GO
CREATE TABLE t_DevelopLog (
    FID nvarchar(50) PRIMARY KEY,
    FDate datetime,
    FModule nvarchar(255),
    FTemplate nvarchar(255),
    FUserName nvarchar(50),
    FDevelopLog nvarchar(max)
)
GO
CREATE TABLE t_filterexpand (
    FExpandToForm int,
    FFilterDesc nvarchar(max),
    FFilterID nvarchar(50),
    FFilterSQL nvarchar(max),
    FFormButtonText nvarchar(max),
    FHavingSQL nvarchar(max),
    FIndex int,
    FOrderByDesc nvarchar(255),
    FOrderBySQL nvarchar(max),
    FProjID nvarchar(50),
    FProjName nvarchar(255),
    FQueryID nvarchar(50)
)
GO
CREATE TABLE t_filterproj (
    FFilterID nvarchar(50),
    FProjName nvarchar(255),
    FIndex int
)
GO
CREATE TABLE t_filterprojDetail (
    FFilterID nvarchar(50),
    FProjName nvarchar(255),
    FGridID int,
    FIndex int,
    FJoin nvarchar(50),
    FFieldAlias nvarchar(max),
    FOperater nvarchar(50),
    FInputValue nvarchar(max),
    FReturnValue nvarchar(max),
    FDescriptValue nvarchar(max)
)
GO
CREATE TABLE t_filterprojSortFields (
    FFilterID nvarchar(50),
    FProjName nvarchar(255),
    FIndex int,
    FTableAlias nvarchar(max),
    FFieldAlias nvarchar(max),
    FSortType nvarchar(4)
)
GO
CREATE TABLE t_gridstyleproj (
    FAlternateBackColor int,
    FAlternateForeColor int,
    FAutoSizeRows bit,
    FDynamicRowStyleExpress nvarchar(max),
    FEmptyAreaBackColor int,
    FExtendColName nvarchar(255),
    FExtendCols int,
    FFixedBackColor int,
    FFixedForeColor int,
    FFont nvarchar(255),
    FFooterBackColor int,
    FFooterForeColor int,
    FFooterText nvarchar(max),
    FFrozenCols int,
    FGridID nvarchar(255),
    FHeaderRowHeight int,
    FHighLightBackColor int,
    FHighLightForeColor int,
    FHighLightTransparent bit,
    FIndex int,
    FLanguageName nvarchar(50),
    FProjName nvarchar(255),
    FRowHeight int,
    FRowNumberWidth int,
    FSubtotalPosition int,
    FSubtotalStyles nvarchar(max),
    FUserID int
)
GO
CREATE TABLE t_gridstyleproj_col (
    FAlign int,
    FBackColor int,
    FCaption nvarchar(255),
    FDynamicCellStyleExpress nvarchar(max),
    FFieldName nvarchar(255),
    FFieldType int,
    FFooter1 nvarchar(255),
    FFooter2 nvarchar(255),
    FForeColor int,
    FFormat nvarchar(255),
    FGridID nvarchar(255),
    FIndex int,
    FLanguageName nvarchar(50),
    FProjName nvarchar(255),
    FUserID int,
    FVisible bit,
    FWidth int,
    FWordWrap bit
)
GO
CREATE TABLE t_gridstyleproj_col_web (
    FGridID nvarchar(255),
    FIndex int,
    FLanguageName nvarchar(50),
    FProjName nvarchar(255),
    FUserID int
)
GO
CREATE TABLE t_gridstyleproj_web (
    FGridID nvarchar(255),
    FIndex int,
    FLanguageName nvarchar(50),
    FProjName nvarchar(255),
    FUserID int
)
GO
CREATE TABLE t_help (
    FParentID nvarchar(50),
    FSystem nvarchar(50),
    FFormName nvarchar(50),
    FTopic nvarchar(50),
    FHelp image
)
GO
CREATE TABLE t_help_dir (
    FID nvarchar(50),
    FParentID nvarchar(50),
    FName nvarchar(255),
    FSystem nvarchar(50),
    FFormName nvarchar(50),
    FTopic nvarchar(50),
    FIndex int
)
GO
CREATE TABLE t_Item (
    FCheck int,
    FCode nvarchar(50),
    FDetail bit,
    FDisabled bit,
    FFullName nvarchar(255),
    FID int NOT NULL,
    FItemClassID nvarchar(50),
    FName nvarchar(255),
    FNodeKey nvarchar(255),
    FParentID int,
    FViewableUsers nvarchar(1000),
    CONSTRAINT PK_t_Item PRIMARY KEY (FID)
)
GO
CREATE TABLE t_ItemClass (
    FParentID int,
    FItemClassID nvarchar(50) NOT NULL,
    FIndex int,
    FName nvarchar(80),
    FComment nvarchar(250),
    FModifier nvarchar(50),
    FModiDate datetime,
    FSQLTableName nvarchar(50),
    FVisible bit,
    FProtect bit,
    FType int,
    FUpdateType int,
    FCodeType int,
    FDataStyle int,
    FUseFreeEditForm bit,
    FRetrieveAtOpen bit,
    FAllowGroup bit,
    FGroupTableName nvarchar(50),
    FDataMustAtLeaf bit,
    FRecordViewProtect int,
    FFixedAttachFilter nvarchar(max),
    FNodeKeyLength int,
    FGroupLevels int,
    FGroupCodeRule nvarchar(255),
    FGroupNodeFormat nvarchar(255),
    FGroupAloneProtect bit,
    FGroupAddableUsers nvarchar(255),
    FGroupEditableUsers nvarchar(255),
    FGroupDelableUsers nvarchar(255),
    FViewableUsers nvarchar(255),
    FAddableUsers nvarchar(255),
    FEditableUsers nvarchar(255),
    FLogicDelableUsers nvarchar(255),
    FDelableUsers nvarchar(255),
    FCheckActive bit,
    FCheckableUsers nvarchar(255),
    FUnCheckableUsers nvarchar(255),
    FEditableAfterCheck bit,
    FDelableAfterCheck bit,
    FCodeFormat nvarchar(255),
    CONSTRAINT PK_t_ItemClass PRIMARY KEY (FItemClassID)
)
GO
CREATE TABLE t_ItemCommand (
    FItemClassID nvarchar(50),
    FForm int,
    FIndex int,
    FCommandName nvarchar(max),
    FCommandText nvarchar(255),
    FCommandClass int,
    FCommandDefined nvarchar(max),
    FShortCut int,
    FUsed bit,
    FIcon image,
    FInMenuBar int,
    FMenuText nvarchar(255),
    FMenuIndex int,
    FMenuDelimiter bit,
    FButtonText nvarchar(255),
    FButtonIndex int,
    FButtonIndexName nvarchar(255),
    FButtonDelimiter bit,
    FToolTipText nvarchar(255),
    FContextMenuText nvarchar(255),
    FContextMenuIndex int,
    FContextMenuIndexName nvarchar(255),
    FContextMenuDelimiter bit,
    FEnabledExpress nvarchar(255),
    FDisabledPrompt nvarchar(max),
    FVisibleExpress nvarchar(255),
    FBatchProcessable bit,
    FProtect bit,
    FDoableUsers nvarchar(255),
    FFunctionID nvarchar(255)
)
GO
CREATE TABLE t_ItemGroup (
    FCode nvarchar(50),
    FDisplayField nvarchar(255),
    FFilterField nvarchar(max),
    FFullName nvarchar(255),
    FID int,
    FItemClassID nvarchar(50),
    FName nvarchar(255),
    FNodeKey nvarchar(255),
    FParentID int,
    FSourceStringSelect nvarchar(max),
    FSQLColumnName nvarchar(255),
    FSrcField nvarchar(255),
    FSrcTable nvarchar(255),
    FViewableUsers nvarchar(1000)
)
GO
CREATE TABLE t_ItemPropDesc (
    FItemClassID nvarchar(50),
    FIndex int,
    FName nvarchar(255),
    FComment nvarchar(255),
    FSQLColumnName nvarchar(50),
    FDataType nvarchar(50),
    FSize nvarchar(50),
    FDefault nvarchar(255),
    FDefaultValue nvarchar(255),
    FEditMask nvarchar(50),
    FFormat nvarchar(255),
    FSrcTable nvarchar(255),
    FSrcField nvarchar(255),
    FSrcFilter nvarchar(50),
    FDisplayField nvarchar(255),
    FFilterField nvarchar(50),
    FPageName nvarchar(50),
    FPropType int,
    FFilter bit,
    FVisible bit,
    FVisibleExpress nvarchar(max),
    FEditable bit,
    FEditableExpress nvarchar(max),
    FAllowBatchModi bit,
    FIsCopy bit,
    FUnique bit,
    FAllowNull bit,
    FMustInput bit,
    FExpress nvarchar(255),
    FValidExpress nvarchar(255),
    FValidMessage nvarchar(255),
    FDynFixedAttachFilter nvarchar(255),
    FDynTempAttachFilter nvarchar(255),
    FProtect bit,
    FRelDataProtectMap bit,
    FEditorType int,
    FAutoPostBack bit,
    FImageStoreType int,
    FImageServerStorePath nvarchar(255),
    FColumnInfo nvarchar(max),
    FViewableUsers nvarchar(255),
    FEditableUsers nvarchar(255)
)
GO
CREATE TABLE t_LanguageData (
    FKey nvarchar(max),
    FLanguageName nvarchar(50),
    FText nvarchar(max),
    FClass int
)
GO
CREATE TABLE t_LanguageObject (
    FDetail int,
    FIndex int,
    FKey nvarchar(255),
    FName nvarchar(255),
    FObjectName nvarchar(255),
    FObjectType nvarchar(50),
    FParent nvarchar(255)
)
GO
CREATE TABLE t_LanguageType (
    FIndex int,
    FIsDefault bit,
    FLanguageName nvarchar(50),
    FMenuText nvarchar(50),
    FVisible bit
)
GO
CREATE TABLE t_LockData (
    FComputerName nvarchar(255),
    FDataKey nvarchar(255),
    FDescript nvarchar(255),
    FLockTime datetime,
    FTableName nvarchar(255),
    FUserName nvarchar(50)
)
GO
CREATE TABLE t_m_chkexpand (
    FAutoCheckComment nvarchar(max),
    FAutoCheckNext bit,
    FAutoCheckNextCondition nvarchar(max),
    FAutoFinalCheck bit,
    FCheckCommentSupport bit,
    FChkCmtBasicTable nvarchar(255),
    FCommandPrompt nvarchar(255),
    FLevel int,
    FOKCommandText nvarchar(max),
    FReturnCommandText nvarchar(max),
    FReturnSupport bit,
    FReturnToLevel int,
    FTemplateID nvarchar(50)
)
GO
CREATE TABLE t_m_Command (
    FBatchProcessable bit,
    FButtonDelimiter bit,
    FButtonIndex int,
    FButtonText nvarchar(255),
    FCommandClass int,
    FCommandDefined nvarchar(max),
    FCommandName nvarchar(255),
    FCommandText nvarchar(255),
    FDisabledPrompt nvarchar(max),
    FDoableUsers nvarchar(1000),
    FEnabledExpress nvarchar(max),
    FIcon image,
    FIndex int,
    FInMenuBar int,
    FMenuDelimiter bit,
    FMenuIndex int,
    FMenuText nvarchar(255),
    FProtect bit,
    FShortCut int,
    FStateCommandName nvarchar(255),
    FTemplateID nvarchar(50),
    FToolTipText nvarchar(255),
    FType int,
    FUsed bit,
    FVisibleExpress nvarchar(max)
)
GO
CREATE TABLE t_m_ctl_base (
    FAnchor int,
    FAttachFilter nvarchar(max),
    FBackColor int,
    FBorderStyle int,
    FColumnInfo nvarchar(max),
    FComboAutoRowsHeight int,
    FComboStyle int,
    FCtlClass nvarchar(50),
    FDataType int,
    FDBKey bit,
    FDefaultValue nvarchar(255),
    FDescript nvarchar(255),
    FDisplayField nvarchar(255),
    FDynFixedAttachFilter nvarchar(max),
    FDynTempAttachFilter nvarchar(max),
    FEditable int,
    FEditableExpress nvarchar(max),
    FEditableUsers nvarchar(1000),
    FEditMask nvarchar(255),
    FEditorType int,
    FEnabled int,
    FExpression nvarchar(max),
    FFieldName nvarchar(255),
    FFilter bit,
    FFilterAttachFilter nvarchar(max),
    FFilterField nvarchar(max),
    FFilterIndex int,
    FFilterTempAttachFilter nvarchar(max),
    FFont nvarchar(255),
    FForeColor int,
    FFormat nvarchar(255),
    FHeight int,
    FIsCopy bit,
    FLabelAlign int,
    FLabelFont nvarchar(255),
    FLabelForeColor int,
    FLabelText nvarchar(255),
    FLeft int,
    FMultiLine bit,
    FMustInput bit,
    FMustInputExpress nvarchar(max),
    FName nvarchar(255),
    FOpenDropDownStyle int,
    FParent nvarchar(255),
    FPrint bit,
    FProtect bit,
    FRelationField nvarchar(255),
    FSelActiveByField nvarchar(255),
    FShowLabel bit,
    FSourceString nvarchar(max),
    FSrcField nvarchar(255),
    FSrcTable nvarchar(255),
    FTabIndex int,
    FTempAttachFilter nvarchar(max),
    FTemplateID nvarchar(50),
    FTextAlign int,
    FTextField nvarchar(255),
    FTop int,
    FUpdate int,
    FUserValidationString nvarchar(max),
    FValidationMessage nvarchar(255),
    FValidationString nvarchar(max),
    FValue1 nvarchar(255),
    FValue2 nvarchar(255),
    FViewableUsers nvarchar(1000),
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_ctl_button (
    FAnchor int,
    FCommandName nvarchar(255),
    FDescript nvarchar(255),
    FDoableUsers nvarchar(1000),
    FEnabled int,
    FEnabledExpress nvarchar(max),
    FFlatStyle int,
    FFont nvarchar(255),
    FForeColor int,
    FHeight int,
    FImage image,
    FLeft int,
    FName nvarchar(255),
    FParent nvarchar(255),
    FProtect bit,
    FStateCommandName nvarchar(255),
    FTabIndex int,
    FTag nvarchar(max),
    FTemplateID nvarchar(50),
    FText nvarchar(max),
    FTextImageRelation int,
    FToolTipText nvarchar(255),
    FTop int,
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_ctl_grid (
    FActiveColBeginNew nvarchar(255),
    FAllowEdit bit,
    FAllowEmpty bit,
    FAllowUpdate int,
    FAnchor int,
    FAutoSizeRows bit,
    FBorderStyle int,
    FDescript nvarchar(255),
    FEditableExpress nvarchar(max),
    FEditableUsers nvarchar(1000),
    FEditDefaultRows int,
    FFilter bit,
    FFilterField nvarchar(max),
    FFilterIndex int,
    FFont nvarchar(255),
    FGridID int,
    FHeight int,
    FHideZero bit,
    FIsCopy bit,
    FKeyActionEnter int,
    FLeft int,
    FMustInputExpress nvarchar(max),
    FName nvarchar(255),
    FParent nvarchar(255),
    FProtect bit,
    FRelField nvarchar(255),
    FRowHeight int,
    FRowNumberColWidth int,
    FSelActiveBy nvarchar(255),
    FSelectionMode int,
    FSelSourceString nvarchar(max),
    FSelSrcAttachFilter nvarchar(max),
    FSelSrcTempAttachFilter nvarchar(max),
    FShowCaption bit,
    FShowFooter bit,
    FShowRowNumber bit,
    FSourceFilter nvarchar(max),
    FSourceString nvarchar(max),
    FTabIndex int,
    FTemplateID nvarchar(50),
    FTop int,
    FUpdateTableName nvarchar(255),
    FViewableUsers nvarchar(1000),
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_ctl_gridcol (
    FAllowEdit bit,
    FAttachFilter nvarchar(max),
    FAutoReloadData bit,
    FBackColor int,
    FCaption nvarchar(255),
    FColumnInfo nvarchar(max),
    FComboAutoRowsHeight int,
    FComboStyle int,
    FDataType int,
    FDBKey bit,
    FDefaultValue nvarchar(255),
    FDescript nvarchar(255),
    FDisplayField nvarchar(255),
    FDynFixedAttachFilter nvarchar(max),
    FDynTempAttachFilter nvarchar(max),
    FEditableExpress nvarchar(max),
    FEditableUsers nvarchar(1000),
    FEditMask nvarchar(255),
    FEditorType int,
    FExpression nvarchar(max),
    FFieldName nvarchar(255),
    FFieldType int,
    FFilter bit,
    FFilterAttachFilter nvarchar(max),
    FFilterField nvarchar(max),
    FFilterIndex int,
    FFilterTempAttachFilter nvarchar(max),
    FFooter1 nvarchar(255),
    FFooter2 nvarchar(255),
    FFooterMerging bit,
    FFooterText nvarchar(max),
    FForeColor int,
    FFormat nvarchar(255),
    FGridID int,
    FHideZero bit,
    FIndex int,
    FIsCopy bit,
    FMustInput bit,
    FMustInputExpress nvarchar(max),
    FName nvarchar(255),
    FOpenDropDownStyle int,
    FParent nvarchar(255),
    FPrint bit,
    FProtect bit,
    FRelationField nvarchar(255),
    FRowNumberCaption nvarchar(255),
    FrozenCols int,
    FSelActiveByField nvarchar(255),
    FSourceString nvarchar(max),
    FSrcField nvarchar(255),
    FSrcTable nvarchar(255),
    FTempAttachFilter nvarchar(max),
    FTemplateID nvarchar(50),
    FTextAlign int,
    FUnique bit,
    FUpdate int,
    FUserValidationString nvarchar(max),
    FValidationExpression nvarchar(max),
    FValidationMessage nvarchar(255),
    FViewableUsers nvarchar(1000),
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_ctl_image (
    FAnchor int,
    FBorderStyle int,
    FDescript nvarchar(255),
    FEditable int,
    FEditableExpress nvarchar(max),
    FEditableUsers nvarchar(1000),
    FFieldName nvarchar(255),
    FFileNameStoreField nvarchar(255),
    FFileNameStoreType int,
    FHeight int,
    FImage image,
    FImageUrl nvarchar(255),
    FIsCopy bit,
    FLeft int,
    FMaxSize int,
    FMustInput bit,
    FMustInputExpress nvarchar(max),
    FName nvarchar(255),
    FNavigateUrl nvarchar(255),
    FParent nvarchar(255),
    FPrint bit,
    FProtect bit,
    FRelationField nvarchar(255),
    FSelActiveByField nvarchar(255),
    FServerStorePath nvarchar(255),
    FSizeMode int,
    FSrcField nvarchar(255),
    FSrcTable nvarchar(255),
    FStoreType int,
    FTemplateID nvarchar(50),
    FTop int,
    FUpdate int,
    FViewableUsers nvarchar(1000),
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_ctl_label (
    FAnchor int,
    FBackColor int,
    FBorderStyle int,
    FFont nvarchar(255),
    FForeColor int,
    FHeight int,
    FLeft int,
    FName nvarchar(255),
    FNavigateUrl nvarchar(255),
    FParent nvarchar(255),
    FPrint bit,
    FTemplateID nvarchar(50),
    FText nvarchar(max),
    FTextAlign int,
    FTop int,
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_ctl_line (
    FAnchor int,
    FBorderColor int,
    FBorderStyle int,
    FBorderWidth int,
    FDashStyle int,
    FHeight int,
    FLeft int,
    FLineStyle int,
    FName nvarchar(255),
    FParent nvarchar(255),
    FPrint bit,
    FTemplateID nvarchar(50),
    FTop int,
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_ctl_tabControl (
    FAnchor int,
    FBackColor int,
    FCtlClass nvarchar(50),
    FFont nvarchar(255),
    FForeColor int,
    FHeight int,
    FLeft int,
    FName nvarchar(255),
    FScaleControlStyle int,
    FTabIndex int,
    FTabPages nvarchar(max),
    FTemplateID nvarchar(50),
    FTop int,
    FVisible int,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_m_DBField (
    FDataType nvarchar(50) DEFAULT N'文本',
    FIndex int,
    FName nvarchar(255),
    FSQLColumnName nvarchar(255),
    FSrcField nvarchar(50) DEFAULT '',
    FSrcFilter nvarchar(max),
    FSrcTable nvarchar(255),
    FTableID int
)
GO
CREATE TABLE t_m_DBTable (
    FGroupID int,
    FIndex int,
    FName nvarchar(255),
    FOrder int,
    FSQLTableName nvarchar(50),
    FTableID int
)
GO
CREATE TABLE t_m_def_base (
    FClass int,
    FDefaultValue nvarchar(255),
    FFieldName nvarchar(255),
    FTemplateID nvarchar(50),
    FUserID int
)
GO
CREATE TABLE t_m_def_gridcol (
    FDefaultValue nvarchar(255),
    FFieldName nvarchar(255),
    FGridID int,
    FTemplateID nvarchar(50),
    FUserID int
)
GO
CREATE TABLE t_m_form (
    FActiveEditorBeginNew nvarchar(255),
    FBackColor int,
    FClass int,
    FClosedChkLevel int,
    FCodeFormat nvarchar(255),
    FComment nvarchar(max),
    FEditableAfterCheck1 bit,
    FEditableAfterCheck2 bit,
    FEditableAfterCheck3 bit,
    FEditableAfterCheck4 bit,
    FEditableAfterDisabled bit,
    FFinalCheckLevel int,
    FFixedAttachFilter nvarchar(max),
    FFixedWindow bit,
    FHeight int,
    FIndex int,
    FListDefOrderBy nvarchar(255),
    FListRetrieveAfterOpen bit,
    FMaxKey nvarchar(50),
    FModel int,
    FModiDate datetime,
    FModification int,
    FMultiData int,
    FPageDirection nvarchar(50),
    FPageHeight int,
    FPageName nvarchar(255),
    FPageWidth int,
    FParentID int,
    FProtect bit,
    FScaleControlStyle int,
    FSourceString nvarchar(max),
    FTempAttachFilter nvarchar(max),
    FTemplateID nvarchar(50) NOT NULL,
    FTemplateName nvarchar(255),
    FUpdateTableName nvarchar(255) DEFAULT '',
    FUserSourceString nvarchar(max),
    FViewableUsers nvarchar(1000),
    FVisible int,
    FWidth int,
    CONSTRAINT PK_t_m_form PRIMARY KEY (FTemplateID)
)
GO
CREATE TABLE t_m_Rel_BillSet (
    FTemplateID nvarchar(50),
    FRelTemplateID nvarchar(50),
    FRelFieldName nvarchar(50),
    FGridID int,
    FText nvarchar(255),
    FDispGridID int,
    FOrder int,
    FComment nvarchar(255),
    FClass nvarchar(50),
    FRemoveComFilter bit,
    FFilter nvarchar(255),
    FType int,
    FVisible bit
)
GO
CREATE TABLE t_menu_nvg_layer (
    FParentID int,
    FLayerID nvarchar(50) NOT NULL,
    FLayerName nvarchar(255),
    FIndex int,
    FActiveNodeID nvarchar(255),
    FShowCorrelative bit,
    FComment nvarchar(max),
    FModifier nvarchar(50),
    FModiDate datetime,
    CONSTRAINT PK_t_menu_nvg_layer PRIMARY KEY (FLayerID)
)
GO
CREATE TABLE t_menu_nvg_layer_correlative (
    FLayerID nvarchar(50),
    FIndex int,
    FActiveCommandID nvarchar(255),
    FCommandText nvarchar(255)
)
GO
CREATE TABLE t_menu_nvg_layer_ctl (
    FLayerID nvarchar(50),
    FCtlClass nvarchar(50),
    FTop int,
    FLeft int,
    FWidth int,
    FHeight int,
    FText nvarchar(max),
    FImage image,
    FActiveImage image,
    FImageUrl nvarchar(255),
    FNavigateUrl nvarchar(255),
    FActiveCommandID nvarchar(255),
    FFont nvarchar(255),
    FForeColor int,
    FBackColor int,
    FTextAlign int,
    FBorderStyle int,
    FSizeMode int,
    FLineStyle int,
    FDashStyle int,
    FBorderColor int,
    FBorderWidth int,
    FName nvarchar(50),
    FAnchor int,
    FTag nvarchar(max),
    FParent nvarchar(255)
)
GO
CREATE TABLE t_menu_tvw_group (
    FClass nvarchar(50),
    FID int NOT NULL,
    FCode nvarchar(50),
    FName nvarchar(255),
    FParentID int,
    FNodeKey nvarchar(255),
    CONSTRAINT PK_t_menu_tvw_group PRIMARY KEY (FClass, FID)
)
GO
CREATE TABLE t_menu_tvw_udf_command (
    FCommandName nvarchar(50) NOT NULL,
    FCommandText nvarchar(255),
    FNavigateUrl nvarchar(max),
    FParentID int,
    FIndex int,
    FUsed bit,
    FIcon image,
    CONSTRAINT PK_t_menu_tvw_udf_command PRIMARY KEY (FCommandName)
)
GO
CREATE TABLE t_menu_tvw_user_command (
    FClass nvarchar(50),
    FCommandID nvarchar(255),
    FCommandType nvarchar(50),
    FIndex int,
    FParentID int,
    FUserID int
)
GO
CREATE TABLE t_menu_tvw_user_group (
    FClass nvarchar(50),
    FCode nvarchar(50),
    FID int,
    FName nvarchar(255),
    FNodeKey nvarchar(255),
    FParentID int,
    FUserID int
)
GO
CREATE TABLE t_Message (
    FLinks nvarchar(max),
    FMessageText nvarchar(max),
    FRead bit,
    FReceUserID int,
    FSendTime datetime,
    FSendUserID int,
    FUserID int
)
GO
CREATE TABLE t_OA_CommonChkCmt (
    FClass int,
    FContent nvarchar(max),
    FOwnerUserID int
)
GO
CREATE TABLE t_OA_DocChkStep (
    FDocInfoID nvarchar(38),
    FStep int,
    FStepName nvarchar(50),
    FMustProc bit,
    FOptional bit,
    FIntoDoc bit,
    FMultiProc bit,
    FMustProcConditionSQL nvarchar(max),
    FMustProcConditionDesc nvarchar(max),
    FProcPeoples int,
    FDirectlyLeader bit,
    FChkStateIntoField nvarchar(50),
    FChkNameIntoField nvarchar(50),
    FChkCmtIntoField nvarchar(50),
    FChkTimeIntoField nvarchar(50),
    FChkIDIntoField nvarchar(50)
)
GO
CREATE TABLE t_OA_DocChkStepOrg (
    FDocInfoID nvarchar(38),
    FStep int,
    FOrgnizeID nvarchar(50),
    FOrgnizeType nvarchar(10),
    FIndex int
)
GO
CREATE TABLE t_OA_DocInfo (
    FDocInfoID nvarchar(38),
    FDocInfoName nvarchar(255),
    FParentID nvarchar(38),
    FFullName nvarchar(max),
    FNodeKey nvarchar(255),
    FNodeType nvarchar(50),
    FSrcType int,
    FSrcID nvarchar(50),
    FFinalIntoDoc bit,
    FFinalStateIntoField nvarchar(255),
    FFinalCheckerIntoField nvarchar(255),
    FFinalCheckerIDIntoField nvarchar(255),
    FFinalCheckDateIntoField nvarchar(255),
    FFinalCheckCommentIntoField nvarchar(255),
    FFilterFieldName nvarchar(255),
    FFilterFieldType int,
    FAttachFilter nvarchar(max),
    FIndex int,
    FType int DEFAULT 0,
    FFileID nvarchar(50)
)
GO
CREATE TABLE t_OA_DocPacks (
    FCreateTime datetime,
    FCreatorID nvarchar(50),
    FCreatorName nvarchar(255),
    FCurOwnerID nvarchar(50),
    FCurOwnerName nvarchar(255),
    FDocPackID nvarchar(50),
    FDocPackName nvarchar(255)
)
GO
CREATE TABLE t_OA_FileExamines (
    FCheckComment nvarchar(max),
    FCheckerID nvarchar(50),
    FCheckerName nvarchar(255),
    FCheckResult bit,
    FCheckStep int,
    FCheckTime datetime,
    FDocInfoID nvarchar(50),
    FFileID nvarchar(50),
    FFinal bit
)
GO
CREATE TABLE t_OA_Files (
    FDocPackID nvarchar(50),
    FDocInfoID nvarchar(50),
    FFileID nvarchar(255),
    FFileName nvarchar(max),
    FFileDesc nvarchar(max),
    FFileContent image,
    FFileExtension nvarchar(50),
    FFileType nvarchar(50),
    FFileLength int,
    FCheckState nvarchar(50),
    FCheckerID nvarchar(50),
    FCheckStep int,
    FIntoFolder bit,
    FCreateTime datetime,
    FCreatorName nvarchar(50),
    FCreatorID nvarchar(50),
    FTempChkCmt nvarchar(max),
    FParentID nvarchar(50),
    FNodeType int,
    FIndex int,
    FViewableUsers nvarchar(max),
    FEditableUsers nvarchar(max),
    FDelableUsers nvarchar(max)
)
GO
CREATE TABLE t_OA_Files_Fields (
    FFileID nvarchar(50),
    FFieldName nvarchar(50),
    FSrcDataSet nvarchar(50),
    FSrcDataSetDesc nvarchar(50),
    FSrcField nvarchar(50),
    FSrcFieldDesc nvarchar(250),
    FExpression nvarchar(max),
    FFillExpress nvarchar(max),
    FMultiLine bit,
    FStopField bit,
    FScript nvarchar(max),
    FDataType int,
    FStatusText nvarchar(250),
    FGrid int,
    FIndex int
)
GO
CREATE TABLE t_OA_Func (
    FFuncID nvarchar(38),
    FFuncName nvarchar(255),
    FParentID nvarchar(38),
    FFullName nvarchar(max),
    FNodeType int,
    FFuncType int DEFAULT 0,
    FIndex int,
    FType int DEFAULT 0
)
GO
CREATE TABLE t_OA_FuncDocs (
    FFuncID nvarchar(38),
    FDocInfoID nvarchar(38),
    FMustProc bit,
    FMustHaveDoc nvarchar(38),
    FMaxDocs int,
    FProcLimitDays int,
    FShareLevel int,
    FInitOpen bit,
    FCloseDocPack bit,
    FIndex int,
    FCtrlByOwner int,
    FEditable bit,
    FDelable bit,
    FAddable bit
)
GO
CREATE TABLE t_OA_Notify (
    FContent nvarchar(max),
    FEndDate datetime,
    FKind nvarchar(50),
    FNotifyID nvarchar(50),
    FPromulgate int,
    FPromulgateDate datetime,
    FPromulgator nvarchar(50),
    FStartDate datetime,
    FState int,
    FTitle nvarchar(255)
)
GO
CREATE TABLE t_OA_OnlineUser (
    FLoginDate datetime,
    FLoginMachine nvarchar(255),
    FUserID int
)
GO
CREATE TABLE t_OA_TaskMsg (
    FBusinessName nvarchar(50),
    FContent nvarchar(max),
    FDocPackID nvarchar(50),
    FFinishTime datetime,
    FFlowID nvarchar(50),
    FFuncID nvarchar(50),
    FMsgState nvarchar(50),
    FMsgType nvarchar(50),
    FReceiverID nvarchar(50),
    FReceiverName nvarchar(50),
    FReceiveTime datetime,
    FSenderID nvarchar(50),
    FSenderName nvarchar(50),
    FSendTime datetime,
    FTaskMsgID nvarchar(50)
)
GO
CREATE TABLE t_OA_Urge (
    FReplyDate datetime,
    FReplyOpi nvarchar(255),
    FReplyUserID nvarchar(50),
    FReplyUserName nvarchar(255),
    FSenderID nvarchar(50),
    FSenderName nvarchar(255),
    FUrgeCTime datetime,
    FUrgeDate datetime,
    FUrgeID nvarchar(50),
    FUrgeMTime datetime,
    FUrgeOpi nvarchar(255),
    FUrgeTask nvarchar(255)
)
GO
CREATE TABLE t_OperateLog (
    FComputerName nvarchar(255),
    FDate datetime,
    FDescript nvarchar(255),
    FUserID int
)
GO
CREATE TABLE t_pnt_ctl_base (
    FClass int,
    FFormatID nvarchar(50),
    FParentID nvarchar(50)
)
GO
CREATE TABLE t_pnt_ctl_grid (
    FClass int,
    FFormatID nvarchar(50),
    FGridID int,
    FParentID nvarchar(50),
    FPrintRows bit
)
GO
CREATE TABLE t_pnt_ctl_gridcol (
    FClass int,
    FFormatID nvarchar(50),
    FParentID nvarchar(50)
)
GO
CREATE TABLE t_pnt_ctl_image (
    FClass int,
    FFormatID nvarchar(50),
    FParentID nvarchar(50)
)
GO
CREATE TABLE t_pnt_ctl_label (
    FClass int,
    FFormatID nvarchar(50),
    FParentID nvarchar(50)
)
GO
CREATE TABLE t_pnt_ctl_line (
    FClass int,
    FFormatID nvarchar(50),
    FParentID nvarchar(50)
)
GO
CREATE TABLE t_pnt_form (
    FClass int,
    FComment nvarchar(max),
    FDefault bit,
    FFixPrint nvarchar(255),
    FFormatID nvarchar(50),
    FFormatName nvarchar(255),
    FIndex int,
    FMarginBottom nvarchar(255),
    FMarginLeft int,
    FMarginRight nvarchar(255),
    FMarginTop int,
    FPageCount int,
    FPageDirection nvarchar(50),
    FPageFooterAlign int,
    FPageFooterFont nvarchar(255),
    FPageFooterText nvarchar(max),
    FPageHeaderAlign int,
    FPageHeaderFont nvarchar(255),
    FPageHeaderText nvarchar(max),
    FPageHeight int,
    FPageName nvarchar(255),
    FPageWidth int,
    FParentID nvarchar(50),
    FUserSourceString nvarchar(max),
    FVisible bit,
    FXmlDetailTableName nvarchar(255),
    FXMLDocument nvarchar(max),
    FXmlReportName nvarchar(255)
)
GO
CREATE TABLE t_print_grid (
    FPrintID nvarchar(255) NOT NULL,
    FProjName nvarchar(255) NOT NULL,
    FGridID nvarchar(255) NOT NULL,
    FSpecifyHeaderFont bit,
    FHeaderFont nvarchar(255) NOT NULL,
    FHeaderRowHeight int,
    FSpecifyBodyFont bit,
    FBodyFont nvarchar(255),
    FBodyRowHeight int,
    FSpecifyBodyLines bit,
    FBodyLines int,
    FBodyWrap bit,
    FPageSummary bit,
    FFullWidth bit,
    FSeperateHeight int,
    FSeperateLine bit,
    FRepeatHeaderDoc bit,
    FRepeatFooterDoc bit,
    FField1 nvarchar(250),
    FField2 nvarchar(250),
    FField3 nvarchar(250),
    FField4 nvarchar(250),
    FField5 nvarchar(250),
    CONSTRAINT PK_t_print_grid PRIMARY KEY (FPrintID,FProjName,FGridID)
)
GO
CREATE TABLE t_print_gridcolInfo (
    FPrintID nvarchar(255) NOT NULL,
    FProjName nvarchar(255) NOT NULL,
    FGridID nvarchar(255) NOT NULL,
    FColIndex int NOT NULL,
    FColWidth int,
    FColVisible bit,
    FColFormat nvarchar(255),
    FColFont nvarchar(255),
    FColAlign int,
    FColFixedAlign int,
    FColBackColor nvarchar(100),
    FColForeColor nvarchar(100),
    FColTag nvarchar(255),
    FField1 nvarchar(250),
    FField2 nvarchar(250),
    FField3 nvarchar(250),
    FField4 nvarchar(250),
    FField5 nvarchar(250),
    CONSTRAINT PK_t_print_gridcolInfo PRIMARY KEY (FPrintID,FProjName,FGridID,FColIndex)
)
GO
CREATE TABLE t_print_item (
    FPrintID nvarchar(255) NOT NULL,
    FProjName nvarchar(255) NOT NULL,
    FItemKey nvarchar(255) NOT NULL,
    FItemDesc nvarchar(100),
    FPropType int,
    FText nvarchar(max),
    FFont nvarchar(100),
    FColor nvarchar(100),
    FAlign int,
    FFixed bit,
    FVisible bit,
    FField1 nvarchar(250),
    FField2 nvarchar(250),
    FField3 nvarchar(250),
    FField4 nvarchar(250),
    FField5 nvarchar(250),
    CONSTRAINT PK_t_print_item PRIMARY KEY (FPrintID,FProjName,FItemKey)
)
GO
CREATE TABLE t_print_option (
    FPrintID nvarchar(255) NOT NULL,
    FProjName nvarchar(255) NOT NULL,
    FCoverPrint bit,
    FOrderColPrint bit,
    FColorPrint bit,
    FExportDateShow bit,
    FExportDateFormat nvarchar(255),
    FPageNumberShow bit,
    FPageNumberFormat nvarchar(250),
    FExporterShow bit,
    FisListPrint bit,
    FHeaderSpace int,
    FBodySpace int,
    FRedirect bit,
    FField1 nvarchar(250),
    FField2 nvarchar(250),
    FField3 nvarchar(250),
    FField4 nvarchar(250),
    FField5 nvarchar(250),
    CONSTRAINT PK_t_print_option PRIMARY KEY (FPrintID,FProjName)
)
GO
CREATE TABLE t_print_printerlist (
    FPrintID nvarchar(255) NOT NULL,
    FProjName nvarchar(255) NOT NULL,
    FIndex int,
    FPrinterName nvarchar(200),
    FField1 nvarchar(250),
    FField2 nvarchar(250),
    FField3 nvarchar(250),
    FField4 nvarchar(250),
    FField5 nvarchar(250)
)
GO
CREATE TABLE t_print_proj (
    FPrintID nvarchar(255) NOT NULL,
    FProjName nvarchar(255) NOT NULL,
    FIndex int,
    FPrinterName nvarchar(255),
    FPaperName nvarchar(255),
    FPaperWidth int,
    FPaperHeight int,
    FMarginLeft int,
    FMarginTop int,
    FMarginRight int,
    FMarginBottom int,
    FLandscape bit,
    FField1 nvarchar(250),
    FField2 nvarchar(250),
    FField3 nvarchar(250),
    FField4 nvarchar(250),
    FField5 nvarchar(250),
    CONSTRAINT PK_t_print_proj PRIMARY KEY (FPrintID,FProjName)
)
GO
CREATE TABLE t_private_para (
    FKey nvarchar(255),
    FUserID int,
    FValue nvarchar(max)
)
GO
CREATE TABLE t_query_command (
    FQueryID nvarchar(50),
    FFormClass int,
    FIndex int,
    FCommandName nvarchar(255),
    FCommandText nvarchar(255),
    FCommandClass int,
    FCommandDefined nvarchar(max),
    FShortCut int,
    FUsed bit,
    FIcon image,
    FInMenuBar int,
    FMenuText nvarchar(255),
    FMenuIndex int,
    FMenuDelimiter bit,
    FButtonText nvarchar(255),
    FButtonIndex int,
    FButtonDelimiter bit,
    FToolTipText nvarchar(255),
    FContextMenuText nvarchar(255),
    FContextMenuIndex int,
    FContextMenuDelimiter bit,
    FEnabledExpress nvarchar(255),
    FDisabledPrompt nvarchar(max),
    FBatchProcessable bit,
    FFunctionID nvarchar(255)
)
GO
CREATE TABLE t_r_alarm (
    FIndex int,
    FGroup nvarchar(50),
    FName nvarchar(255),
    FText nvarchar(max),
    FVisible bit,
    FVisibleUsers nvarchar(max),
    FQueryType smallint,
    FQueryID nvarchar(50),
    FCheckCommand nvarchar(255),
    FSourceString nvarchar(max),
    FAttachFilter nvarchar(max),
    FInVariable nvarchar(50),
    FInVariableDescript nvarchar(255),
    FInVariableDefault float,
    FNotifyPrompt bit,
    FSpeechPrompt bit,
    FSendToOATask smallint,
    FRowStyle nvarchar(max),
    FComment nvarchar(max)
)
GO
CREATE TABLE t_r_command (
    FButtonDelimiter bit,
    FButtonIndex int,
    FButtonText nvarchar(255),
    FCommandClass int,
    FCommandDefined nvarchar(max),
    FCommandName nvarchar(255),
    FCommandText nvarchar(255),
    FContextMenuDelimiter bit,
    FContextMenuIndex int,
    FContextMenuText nvarchar(255),
    FDisabledPrompt nvarchar(max),
    FEnabledExpress nvarchar(max),
    FIcon image,
    FIndex int,
    FInMenuBar int,
    FMenuDelimiter bit,
    FMenuIndex int,
    FMenuText nvarchar(255),
    FReportID nvarchar(50),
    FToolTipText nvarchar(255),
    FUsed bit
)
GO
CREATE TABLE t_r_main (
    FChartColsCaption nvarchar(255) DEFAULT '',
    FChartColsName nvarchar(255) DEFAULT '',
    FChartDataBindType int DEFAULT 1,
    FChartTitle nvarchar(255) DEFAULT '',
    FChartTypeDefault nvarchar(255) DEFAULT '0',
    FChartView3D nvarchar(255) DEFAULT '0',
    FChartXText nvarchar(max) DEFAULT '',
    FChartYText nvarchar(max) DEFAULT '',
    FComment nvarchar(max),
    FFilterBasicDisplayFields nvarchar(max),
    FFilterBasicTableName nvarchar(max),
    FFilterQueryID nvarchar(max),
    FFilterSQLDefault nvarchar(max),
    FIndex int,
    FParentID int,
    FProtect bit,
    FReportID nvarchar(50) NOT NULL,
    FReportName nvarchar(255),
    FReportStyle int,
    FReportTitle nvarchar(255),
    FRetrieveAtSelectedBasicNode bit,
    FSourceString nvarchar(max),
    FSPScript nvarchar(max),
    FSubtotalFields nvarchar(255),
    FSystemID int,
    FViewableUsers nvarchar(1000),
    FVisible int,
    CONSTRAINT PK_t_r_main PRIMARY KEY (FReportID)
)
GO
CREATE TABLE t_r_relreports (
    FActiveCondition nvarchar(max),
    FButtonText nvarchar(255),
    FCommandIcon image,
    FDblClickActive bit,
    FIndex int,
    FMenuText nvarchar(255),
    FRelReportID nvarchar(50),
    FReportID nvarchar(50),
    FToFilterDesc nvarchar(max),
    FToFilterSQL nvarchar(max),
    FToParas nvarchar(max)
)
GO
CREATE TABLE t_r_sp_colset (
    FFieldName nvarchar(255),
    FIndex int,
    FProtect bit,
    FReportID nvarchar(50),
    FText nvarchar(max),
    FViewableUsers nvarchar(1000),
    FVisible bit,
    FVisibleExpress nvarchar(max)
)
GO
CREATE TABLE t_r_sql_para (
    FComment nvarchar(max),
    FIndex int,
    FModiDate datetime,
    FParaDescFormat nvarchar(255),
    FParentID int,
    FQueryID nvarchar(50),
    FQueryName nvarchar(255),
    FQueryType int
)
GO
CREATE TABLE t_r_sql_para_field (
    FCaption nvarchar(255) DEFAULT '',
    FColumnInfo nvarchar(max) DEFAULT '',
    FComment nvarchar(max) DEFAULT '',
    FDataType int,
    FDefaultValue nvarchar(255) DEFAULT '',
    FDisplayField nvarchar(255) DEFAULT '',
    FDynFixedAttachFilter nvarchar(max) DEFAULT '',
    FDynTempAttachFilter nvarchar(max) DEFAULT '',
    FEditMask nvarchar(255) DEFAULT '',
    FFilterField nvarchar(max) DEFAULT '',
    FIndex int,
    FMustInput bit,
    FOperator nvarchar(50) DEFAULT '',
    FOperatorFixed bit DEFAULT 0,
    FParaName nvarchar(255) DEFAULT '',
    FQueryID nvarchar(50),
    FQueryType int,
    FSourceString nvarchar(max) DEFAULT '',
    FSrcField nvarchar(255) DEFAULT '',
    FSrcTable nvarchar(255) DEFAULT '',
    FStyle nvarchar(max) DEFAULT '',
    FVisible bit,
    FFastFilter bit DEFAULT 0,
    FFastStyle nvarchar(max) DEFAULT ''
)
GO
CREATE TABLE t_r_sql_query (
    FComment nvarchar(max),
    FIndex int,
    FModiDate datetime,
    FParentID int,
    FQueryID nvarchar(50),
    FQueryName nvarchar(255),
    FQueryType int
)
GO
CREATE TABLE t_r_sql_query_field (
    FCaption nvarchar(255) DEFAULT '',
    FColumnInfo nvarchar(max) DEFAULT '',
    FDataType int,
    FDisplayField nvarchar(255) DEFAULT '',
    FEditMask nvarchar(255) DEFAULT '',
    FFieldAlias nvarchar(255) DEFAULT '',
    FFieldName nvarchar(255) DEFAULT '',
    FFilter bit,
    FFilterField nvarchar(max) DEFAULT '',
    FGroup nvarchar(50) DEFAULT '',
    FIndex int,
    FOutPut bit,
    FProtect bit,
    FQueryID nvarchar(50),
    FQueryType int,
    FSort nvarchar(10) DEFAULT '',
    FSourceString nvarchar(max) DEFAULT '',
    FSrcEditorType int,
    FSrcField nvarchar(255) DEFAULT '',
    FSrcTable nvarchar(255) DEFAULT '',
    FTableAlias nvarchar(255) DEFAULT '',
    FViewableUsers nvarchar(1000) DEFAULT '',
    FVisible bit,
    FVisibleExpress nvarchar(max) DEFAULT '',
    FWhereRule nvarchar(max) DEFAULT ''
)
GO
CREATE TABLE t_r_sql_query_relation (
    FFieldName1 nvarchar(255) DEFAULT '',
    FFieldName2 nvarchar(255) DEFAULT '',
    FIndex int,
    FQueryID nvarchar(50),
    FQueryType int,
    FRelation nvarchar(255) DEFAULT '',
    FTableAlias1 nvarchar(255) DEFAULT '',
    FTableAlias2 nvarchar(255) DEFAULT ''
)
GO
CREATE TABLE t_r_sql_query_table (
    FIndex int,
    FQueryID nvarchar(50),
    FQueryType int,
    FTableAlias nvarchar(255) DEFAULT '',
    FTableName nvarchar(255)
)
GO
CREATE TABLE t_r_syspara (
    FKey nvarchar(255) NOT NULL,
    FName nvarchar(255),
    FValue nvarchar(max),
    FVisible bit,
    CONSTRAINT PK_t_r_syspara PRIMARY KEY (FKey)
)
GO
CREATE TABLE t_r_ud_fc (
    FFunctionName nvarchar(255),
    FParas nvarchar(255),
    FSQLFNName nvarchar(255),
    FDescript nvarchar(max),
    FIndex int,
    FFNScript nvarchar(max)
)
GO
CREATE TABLE t_r_ud_grid_cell (
    FColIndex int,
    FColSrc_ValueField nvarchar(255),
    FExpress nvarchar(max),
    FReportID nvarchar(50),
    FRowIndex int,
    FSourceString nvarchar(max),
    FStyle nvarchar(max),
    FText nvarchar(max)
)
GO
CREATE TABLE t_r_ud_grid_cellstyle (
    FReportID nvarchar(50)
)
GO
CREATE TABLE t_r_ud_grid_col (
    FBackColor int,
    FCaption nvarchar(255),
    FDynamicCaptionField nvarchar(255),
    FDynamicSourceString nvarchar(max),
    FDynamicTextField nvarchar(255),
    FDynamicValueField nvarchar(255),
    FExpress nvarchar(max),
    FFieldName nvarchar(255),
    FFieldType int,
    FForeColor int,
    FIndex int,
    FName nvarchar(255),
    FProtect bit,
    FReportID nvarchar(50),
    FSourceString nvarchar(max),
    FViewableUsers nvarchar(1000),
    FVisible bit,
    FVisibleExpress nvarchar(max),
    FWidth int
)
GO
CREATE TABLE t_r_ud_grid_row (
    FDynamicSourceString nvarchar(max),
    FHeight int,
    FIndex int,
    FReportID nvarchar(50),
    FSourceString nvarchar(max),
    FStyle nvarchar(max)
)
GO
CREATE TABLE t_script (
    FClass int,
    FEventName nvarchar(255),
    FIndex int,
    FScript nvarchar(max)
)
GO
CREATE TABLE t_script_hlp (
    FClass int,
    FEventName nvarchar(255),
    FEventPara nvarchar(max),
    FIndex int
)
GO
CREATE TABLE t_script_obj (
    FClass int,
    FEventName nvarchar(255),
    FEventPara nvarchar(max),
    FObjectName nvarchar(255),
    FParentID nvarchar(255),
    FScript nvarchar(max)
)
GO
CREATE TABLE t_skindetail (
    FProjName nvarchar(50),
    FTopic nvarchar(50),
    FKey nvarchar(50),
    FIntValue1 int,
    FIntValue2 int,
    FIntValue3 int,
    FIntValue4 int,
    FIntValue5 int,
    FIntValue6 int,
    FIntValue7 int,
    FIntValue8 int,
    FIntValue9 int,
    FImageValue1 image,
    FImageValue2 image,
    FImageValue3 image,
    FImageValue4 image,
    FImageValue5 image,
    FImageValue6 image,
    FImageValue7 image,
    FImageValue8 image,
    FImageValue9 image
)
GO
CREATE TABLE t_skinproj (
    FProjName nvarchar(50),
    FIsDefault bit,
    FVisible bit,
    FIndex int
)
GO
CREATE TABLE t_SubMessage (
    FCode nvarchar(50),
    FDisabled bit,
    FDisplayField nvarchar(255),
    FFilterField nvarchar(max),
    FID int,
    FName nvarchar(255),
    FSourceStringSelect nvarchar(max),
    FSrcField nvarchar(255),
    FTypeID nvarchar(50)
)
GO
CREATE TABLE t_SubMesType (
    FParentID int,
    FTypeID nvarchar(50) NOT NULL,
    FIndex int,
    FName nvarchar(30),
    FNumFormat nvarchar(50),
    FVisible bit,
    FProtect bit,
    FInput int,
    FComment nvarchar(255),
    FModifier nvarchar(50),
    FModiDate datetime,
    FViewableUsers nvarchar(255),
    FAddableUsers nvarchar(255),
    FEditableUsers nvarchar(255),
    FLogicDelableUsers nvarchar(255),
    FDelableUsers nvarchar(255),
    CONSTRAINT PK_t_SubMesType PRIMARY KEY (FTypeID)
)
GO
CREATE TABLE t_User (
    FComment nvarchar(max),
    FDisabled bit,
    FEmpID int,
    FID int NOT NULL,
    FLeaderID nvarchar(50) DEFAULT '',
    FPwd nvarchar(50),
    FUserName nvarchar(50),
    CONSTRAINT PK_t_User PRIMARY KEY (FID)
)
GO
CREATE TABLE t_UserEntrust (
    FComment nvarchar(max),
    FEndDate datetime,
    FEntrustUserID int,
    FSetDate datetime,
    FStartDate datetime,
    FUserID int
)
GO
CREATE TABLE t_UserGroup (
    FComment nvarchar(max),
    FDefUserID int,
    FFullName nvarchar(255),
    FGroupName nvarchar(50),
    FID int NOT NULL,
    FIndex int,
    FLeaderID nvarchar(50) DEFAULT '',
    FParentID int,
    CONSTRAINT PK_t_UserGroup PRIMARY KEY (FID)
)
GO
CREATE TABLE t_UserGroupRelation (
    FIndex int,
    FUserGroupID int,
    FUserID int
)
GO
CREATE TABLE t_view_mapping (
    FViewName nvarchar(255),
    FTableName nvarchar(255),
    FFilter nvarchar(max),
    FIndex int,
    FViewScript nvarchar(max)
)
GO
-- ---------------------------------------------------------------- reports and filters (EasyReport, EasyWhere) additions
-- The report settings the report window reads from its t_r_main row (ReportForm.frmReport_Load); the designer's new
-- report row leaves them at these defaults.
ALTER TABLE t_r_main ADD FAllowDragColumn bit DEFAULT 1, FAllowLeverGroup bit DEFAULT 0, FAllowSetGrid bit DEFAULT 1, FAllowSetGridColCaption bit DEFAULT 1, FAllowSetGridColFooter bit DEFAULT 1, FAllowSetGridColFormat bit DEFAULT 1, FAllowSort bit DEFAULT 1, FChartLoad int DEFAULT 0, FDefCollapseLevel int DEFAULT 0, FFilterBasicAttachFilter nvarchar(max), FFilterBasicGroupTableAlias nvarchar(255), FFilterBasicTableAlias nvarchar(255), FFilterDescDefault nvarchar(max), FFilterParaDescFormat nvarchar(255), FFilterQueryIDAsAppendFilter bit DEFAULT 0, FGridFilterRow int DEFAULT 1, FHideZero bit DEFAULT 1, FLeverGroupReport bit DEFAULT 0, FMerging bit DEFAULT 0, FMergingColsName nvarchar(255), FRetrieveAtOpen int DEFAULT 0, FSelectionMode int DEFAULT 0, FShowFooter bit DEFAULT 1, FShowRowNumber bit DEFAULT 1, FSubtotalTexts nvarchar(255)
GO
-- The description format of a parameter table is read as text (EasyWhere.SetInitParameter, ParasFilter, the parameter
-- dialog); a report's head row the designer adds leaves it empty.
ALTER TABLE t_r_sql_para ADD CONSTRAINT DF_t_r_sql_para_FParaDescFormat DEFAULT '' FOR FParaDescFormat
GO
-- The rows a designed print format's grid is padded to (EasyPrint RenderReport): a count.
ALTER TABLE t_pnt_ctl_grid ALTER COLUMN FPrintRows int
GO
-- ---------------------------------------------------------------- bills (MiriBex) additions
-- The frozen columns, row-number caption and footer of a bill's grid, which the bill window reads from the grid's
-- row (ModDW.LoadTemplate) and the designer writes there (ModBillDesign.SaveTemplate).
ALTER TABLE t_m_ctl_grid ADD FrozenCols int, FRowNumberCaption nvarchar(255), FFooterText nvarchar(max), FFooterMerging nvarchar(255)
GO
-- ---------------------------------------------------------------- designer (EasyDesigner) additions
-- The container of a bill template's tab, group, panel and split controls (ModBillDesign.LoadContainers and
-- SaveTemplate; the bill window's ModDW reads it the same way): "" for the page, else the container's name.
ALTER TABLE t_m_ctl_tabControl ADD FParent nvarchar(255)
GO
-- The objects of a print format as the print designer writes them (ModPrintDesign.SaveTemplate) and the bill
-- window's print layout reads them (ModDW.LoadPrintTemplate): place, font, text and binding of each object.
ALTER TABLE t_pnt_ctl_label ADD FName nvarchar(255), FParent nvarchar(255), FTop int, FLeft int, FWidth int, FHeight int, FFont nvarchar(255), FForeColor int, FBackColor int, FVisible int, FVisibleExpress nvarchar(max), FPrint bit, FText nvarchar(max), FTextAlign int, FBorderStyle int
GO
ALTER TABLE t_pnt_ctl_base ADD FName nvarchar(255), FParent nvarchar(255), FCtlClass nvarchar(50), FTop int, FLeft int, FWidth int, FHeight int, FFont nvarchar(255), FForeColor int, FBackColor int, FVisible int, FVisibleExpress nvarchar(max), FPrint bit, FMultiLine bit, FLabelText nvarchar(255), FShowLabel bit, FLabelFont nvarchar(255), FLabelForeColor int, FLabelAlign int, FFormat nvarchar(255), FDataType int, FExpression nvarchar(max), FFieldName nvarchar(255), FBorderStyle int, FTextAlign int, FColumnInfo nvarchar(max)
GO
ALTER TABLE t_pnt_ctl_image ADD FName nvarchar(255), FParent nvarchar(255), FTop int, FLeft int, FWidth int, FHeight int, FFont nvarchar(255), FForeColor int, FVisible int, FVisibleExpress nvarchar(max), FPrint bit, FFieldName nvarchar(255), FStoreType int, FServerStorePath nvarchar(255), FSizeMode int, FImage image, FBorderStyle int
GO
ALTER TABLE t_pnt_ctl_line ADD FName nvarchar(255), FParent nvarchar(255), FTop int, FLeft int, FWidth int, FHeight int, FFont nvarchar(255), FForeColor int, FVisible int, FVisibleExpress nvarchar(max), FPrint bit, FLineStyle int, FBorderWidth int, FBorderColor int, FDashStyle int, FBorderStyle int
GO
ALTER TABLE t_pnt_ctl_grid ADD FName nvarchar(255), FParent nvarchar(255), FTop int, FLeft int, FWidth int, FHeight int, FFont nvarchar(255), FForeColor int, FVisible int, FVisibleExpress nvarchar(max), FPrint bit, FUpdateTableName nvarchar(255), FSourceString nvarchar(max), FShowRowNumber bit, FShowFooter bit, FBorderStyle int
GO
ALTER TABLE t_pnt_ctl_gridcol ADD FGridID int, FIndex int, FFieldName nvarchar(255), FName nvarchar(255), FCaption nvarchar(255), FWidth int, FVisible int, FDataType int, FFormat nvarchar(255), FExpression nvarchar(max), FTextAlign int, FFooter1 nvarchar(255), FFooter2 nvarchar(255), FHideZero bit, FBackColor int, FForeColor int
GO
-- ---------------------------------------------------------------- the rights filter
-- 1 when the user may: a member of the super-user group (2), or his ID is in the list's users (before ';'), or one
-- of his groups or its parent group is in the list's groups (after ';'); else 0. As EasyUser's CheckEnabled.
CREATE FUNCTION dbo.OperateAllow (@Users nvarchar(4000), @UserID int)
RETURNS int
AS
BEGIN
    DECLARE @u nvarchar(4000), @g nvarchar(4000), @p int
    IF EXISTS (SELECT 1 FROM t_UserGroupRelation WHERE FUserGroupID=2 AND FUserID=@UserID) RETURN 1
    SET @Users = replace(isnull(@Users,''),' ','')
    SET @p = charindex(';',@Users)
    IF @p = 0
        SELECT @u = @Users, @g = ''
    ELSE
        SELECT @u = left(@Users,@p-1), @g = substring(@Users,@p+1,4000)
    IF charindex(','+cast(@UserID as nvarchar(20))+',', ','+@u+',') > 0 RETURN 1
    IF EXISTS (SELECT 1 FROM t_UserGroupRelation r LEFT OUTER JOIN t_UserGroup g ON r.FUserGroupID=g.FID WHERE r.FUserID=@UserID
               AND (charindex(','+cast(r.FUserGroupID as nvarchar(20))+',', ','+@g+',') > 0
                    OR charindex(','+cast(isnull(g.FParentID,0) as nvarchar(20))+',', ','+@g+',') > 0)) RETURN 1
    RETURN 0
END
GO
-- ---------------------------------------------------------------- the warehouse program's own tables
-- Basic data (classes 02 employees, 04 goods, 05 suppliers, 06 clients; storages, departments).
CREATE TABLE t_Employee (
    FID int NOT NULL,
    FParentID int,
    FCode nvarchar(50),
    FName nvarchar(255),
    FName_Spell nvarchar(255),
    FDisabled bit DEFAULT 0,
    CONSTRAINT PK_t_Employee PRIMARY KEY (FID)
)
GO
CREATE TABLE Base_Materiel (
    FID int NOT NULL,
    FParentID int,
    FCode nvarchar(50),
    FName nvarchar(255),
    FName_Spell nvarchar(255),
    FDisabled bit DEFAULT 0,
    CONSTRAINT PK_Base_Materiel PRIMARY KEY (FID)
)
GO
CREATE TABLE Base_Provider (
    FID int NOT NULL,
    FParentID int,
    FCode nvarchar(50),
    FName nvarchar(255),
    FShortName nvarchar(255),
    FName_Spell nvarchar(255),
    FDisabled bit DEFAULT 0,
    CONSTRAINT PK_Base_Provider PRIMARY KEY (FID)
)
GO
CREATE TABLE Base_Client (
    FID int NOT NULL,
    FParentID int,
    FCode nvarchar(50),
    FName nvarchar(255),
    FShortName nvarchar(255),
    FName_Spell nvarchar(255),
    FDisabled bit DEFAULT 0,
    CONSTRAINT PK_Base_Client PRIMARY KEY (FID)
)
GO
CREATE TABLE Base_Storage (
    FID int NOT NULL,
    FParentID int,
    FCode nvarchar(50),
    FName nvarchar(255),
    FDisabled bit DEFAULT 0,
    CONSTRAINT PK_Base_Storage PRIMARY KEY (FID)
)
GO
CREATE TABLE Base_Dept (
    FID int NOT NULL,
    FParentID int,
    FCode nvarchar(50),
    FName nvarchar(255),
    FDisabled bit DEFAULT 0,
    CONSTRAINT PK_Base_Dept PRIMARY KEY (FID)
)
GO
-- Periods: the open period is the row with FYear=0 and FPeriod='000000'; a closed month has its year and month.
CREATE TABLE Period (
    FYear int NOT NULL,
    FMonth int NOT NULL,
    FPeriod nvarchar(6),
    FStartDate datetime,
    CONSTRAINT PK_Period PRIMARY KEY (FYear,FMonth)
)
GO
-- Stock per storage and goods; its dated copy (a row per day of change) gives the book stock at a date.
CREATE TABLE Materiel_Stock (
    FStorageID int NOT NULL,
    FMaterielID int NOT NULL,
    FInitNumber decimal(18,4) DEFAULT 0,
    FInitMoney decimal(18,4) DEFAULT 0,
    FStockNumber decimal(18,4) DEFAULT 0,
    FStockMoney decimal(18,4) DEFAULT 0,
    CONSTRAINT PK_Materiel_Stock PRIMARY KEY (FStorageID,FMaterielID)
)
GO
CREATE TABLE Materiel_Stock_Check (
    FStorageID int NOT NULL,
    FMaterielID int NOT NULL,
    FDate datetime NOT NULL,
    FStockNumber decimal(18,4),
    FStockMoney decimal(18,4),
    CONSTRAINT PK_Materiel_Stock_Check PRIMARY KEY (FStorageID,FMaterielID,FDate)
)
GO
-- The warehouse's bills (their templates are in the first rows below): a head table and a lines table each. FBillType
-- is the template; FPeriod is '000000' until month-end writes the month (frmSetMonthEnd); FCheck, FChecker1 and
-- FCheckDate1 are what the bill window's approval writes (MiriBex ModCheck).
CREATE TABLE Bill_SaleOutput_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageID int,
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_SaleOutput_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_SaleOutput_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FMaterielCode nvarchar(50),
    FNumber decimal(18,4),
    CONSTRAINT PK_Bill_SaleOutput_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
CREATE TABLE Bill_YieldOutput_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageID int,
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_YieldOutput_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_YieldOutput_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FMaterielCode nvarchar(50),
    FNumber decimal(18,4),
    CONSTRAINT PK_Bill_YieldOutput_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
CREATE TABLE Bill_OtherOutput_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageID int,
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_OtherOutput_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_OtherOutput_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FMaterielCode nvarchar(50),
    FNumber decimal(18,4),
    CONSTRAINT PK_Bill_OtherOutput_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
CREATE TABLE Bill_Move_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageOutID int,
    FStorageInID int,
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_Move_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_Move_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FNumber decimal(18,4),
    CONSTRAINT PK_Bill_Move_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
CREATE TABLE Bill_TJD_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageID int,
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_TJD_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_TJD_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FNumber decimal(18,4),
    CONSTRAINT PK_Bill_TJD_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
CREATE TABLE Bill_StorageCheck_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageID int,
    FMakeDate datetime,
    FLossBillID int DEFAULT 0,
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_StorageCheck_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_StorageCheck_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FAccountNumber decimal(18,4),
    FAccountMoney decimal(18,4),
    FStockNumber decimal(18,4),
    FStockMoney decimal(18,4),
    FPrice decimal(18,4),
    FMarginNumber decimal(18,4),
    FMarginMoney decimal(18,4),
    CONSTRAINT PK_Bill_StorageCheck_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
CREATE TABLE Bill_StorageCheckInput_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageID int,
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_StorageCheckInput_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_StorageCheckInput_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FNumber decimal(18,4),
    FMoney decimal(18,4),
    CONSTRAINT PK_Bill_StorageCheckInput_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
CREATE TABLE Bill_Loss_Base (
    FBillID int NOT NULL,
    FBillNo nvarchar(50),
    FBillType nvarchar(50),
    FDate datetime,
    FPeriod nvarchar(6) DEFAULT '000000',
    FStorageID int,
    FMaker nvarchar(50),
    FMakeDate datetime,
    FRemark nvarchar(255),
    FDisabled bit DEFAULT 0,
    FCheck int DEFAULT 0,
    FCheck1 int DEFAULT 0,
    FChecker1 nvarchar(50),
    FCheckDate1 datetime,
    CONSTRAINT PK_Bill_Loss_Base PRIMARY KEY (FBillID)
)
GO
CREATE TABLE Bill_Loss_Detail (
    FBillID int NOT NULL,
    FOrder int NOT NULL,
    FMaterielID int,
    FNumber decimal(18,4),
    FPrice decimal(18,4),
    FMoney decimal(18,4),
    CONSTRAINT PK_Bill_Loss_Detail PRIMARY KEY (FBillID,FOrder)
)
GO
-- Each insert into and change of Materiel_Stock is kept as the day's row of Materiel_Stock_Check (the book stock
-- that a stock count reads). The carry-over to a new account year (ModMain.UserEvent_OnAfterCreateAccountDB)
-- disables both while it rewrites the balances.
CREATE TRIGGER t_I_SynAddOnMaterielStock ON Materiel_Stock AFTER INSERT
AS
    DELETE FROM Materiel_Stock_Check WHERE EXISTS (SELECT 1 FROM inserted i WHERE i.FStorageID=Materiel_Stock_Check.FStorageID
        AND i.FMaterielID=Materiel_Stock_Check.FMaterielID) AND FDate=convert(datetime,convert(varchar(10),getdate(),120))
    INSERT INTO Materiel_Stock_Check (FStorageID,FMaterielID,FDate,FStockNumber,FStockMoney)
        SELECT FStorageID,FMaterielID,convert(datetime,convert(varchar(10),getdate(),120)),FStockNumber,FStockMoney FROM inserted
GO
CREATE TRIGGER t_I_SynEditOnMaterielStock ON Materiel_Stock AFTER UPDATE
AS
    DELETE FROM Materiel_Stock_Check WHERE EXISTS (SELECT 1 FROM inserted i WHERE i.FStorageID=Materiel_Stock_Check.FStorageID
        AND i.FMaterielID=Materiel_Stock_Check.FMaterielID) AND FDate=convert(datetime,convert(varchar(10),getdate(),120))
    INSERT INTO Materiel_Stock_Check (FStorageID,FMaterielID,FDate,FStockNumber,FStockMoney)
        SELECT FStorageID,FMaterielID,convert(datetime,convert(varchar(10),getdate(),120)),FStockNumber,FStockMoney FROM inserted
GO
-- Stock of one storage (@StockID) per goods (@ID, 0 for all): before @startDate (Before_*) and at @endDate (Less_*),
-- from the dated stock rows; goods without a dated row before the date count their opening balance. @NodeKey (a goods
-- group) is '' from the only caller and selects all goods.
CREATE PROCEDURE GET_Materiel_InOut
    @ID int,
    @NodeKey nvarchar(255),
    @StockID int,
    @startDate datetime,
    @endDate datetime
AS
    SELECT s.FMaterielID,
        cast(isnull((SELECT TOP 1 c.FStockNumber FROM Materiel_Stock_Check c WHERE c.FStorageID=s.FStorageID AND c.FMaterielID=s.FMaterielID
                AND c.FDate<@startDate ORDER BY c.FDate DESC), isnull(s.FInitNumber,0)) as decimal(18,4)) AS Before_Number,
        cast(isnull((SELECT TOP 1 c.FStockMoney FROM Materiel_Stock_Check c WHERE c.FStorageID=s.FStorageID AND c.FMaterielID=s.FMaterielID
                AND c.FDate<@startDate ORDER BY c.FDate DESC), isnull(s.FInitMoney,0)) as decimal(18,4)) AS Before_Money,
        cast(isnull((SELECT TOP 1 c.FStockNumber FROM Materiel_Stock_Check c WHERE c.FStorageID=s.FStorageID AND c.FMaterielID=s.FMaterielID
                AND c.FDate<=@endDate ORDER BY c.FDate DESC), isnull(s.FStockNumber,0)) as decimal(18,4)) AS Less_Number,
        cast(isnull((SELECT TOP 1 c.FStockMoney FROM Materiel_Stock_Check c WHERE c.FStorageID=s.FStorageID AND c.FMaterielID=s.FMaterielID
                AND c.FDate<=@endDate ORDER BY c.FDate DESC), isnull(s.FStockMoney,0)) as decimal(18,4)) AS Less_Money
    FROM Materiel_Stock s
    WHERE s.FStorageID=@StockID AND (@ID=0 OR s.FMaterielID=@ID)
    ORDER BY s.FMaterielID
GO
-- ---------------------------------------------------------------- first rows
-- The super-user group (2) and the administrator (user 2, "admin", password "admin").
INSERT INTO t_UserGroup (FID,FGroupName,FFullName,FParentID,FIndex,FComment) VALUES (2,N'超级用户组',N'超级用户组',0,2,N'系统管理员')
INSERT INTO t_User (FID,FUserName,FPwd,FDisabled,FComment) VALUES (2,N'admin',N'injcf',0,N'系统管理员')
INSERT INTO t_UserGroupRelation (FUserGroupID,FUserID,FIndex) VALUES (2,2,1)
-- The open period.
INSERT INTO Period (FYear,FMonth,FPeriod,FStartDate) VALUES (0,0,'000000','2000-01-01')
-- The task messages of the navigation page's task grid (OA TaskMsgGrid: MiriBex.ContructGrid("OA_TaskMsg", custom
-- query), retrieved with the logged-in user's "G<group>U<user>" for '@'): the received messages, newest first.
INSERT INTO t_r_sql_query (FQueryID,FQueryName,FQueryType,FParentID,FIndex,FComment) VALUES ('OA_TaskMsg',N'OA消息',1,0,1,N'导航页的OA消息表格')
INSERT INTO t_r_sql_query_table (FQueryID,FQueryType,FIndex,FTableName,FTableAlias) VALUES ('OA_TaskMsg',1,1,'t_OA_TaskMsg','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,1,'','''''','FTaskImage',N'',1,1,1,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,2,'','FBusinessName','',N'事项',1,1,1,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,3,'','FContent','',N'内容',1,1,1,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,4,'','FSenderName','',N'发送人',1,1,1,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,5,'','FSendTime','',N'发送时间',3,1,1,0,0,'','2','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,6,'','FMsgType','',N'消息类型',1,1,0,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,7,'','FTaskMsgID','',N'消息号',1,1,0,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,8,'','FDocPackID','',N'卷宗号',1,1,0,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,9,'','FFuncID','',N'功能号',1,1,0,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,10,'','FFlowID','',N'流水号',1,1,0,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,11,'','FSenderID','',N'发送人号',1,1,0,0,0,'','','','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,12,'','FReceiverID','',N'接收人号',1,0,0,0,0,'','','=''@''','',0,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FSrcTable,FSrcEditorType,FVisibleExpress,FViewableUsers) VALUES ('OA_TaskMsg',1,13,'','FMsgState','',N'状态',1,0,0,0,0,'','','=''Receive''','',0,'','')
-- The warehouse program's own commands (ModMain.MenuEvent_CommandClick), under the main menu's "辅助模块".
INSERT INTO t_menu_tvw_udf_command (FCommandName,FCommandText,FNavigateUrl,FParentID,FIndex,FUsed) VALUES ('SysInitialize',N'系统初始化','',0,1,1)
INSERT INTO t_menu_tvw_udf_command (FCommandName,FCommandText,FNavigateUrl,FParentID,FIndex,FUsed) VALUES ('MatInitMgr',N'期初数据录入','',0,2,1)
INSERT INTO t_menu_tvw_udf_command (FCommandName,FCommandText,FNavigateUrl,FParentID,FIndex,FUsed) VALUES ('SetPeriod',N'期间设置','',0,3,1)
INSERT INTO t_menu_tvw_udf_command (FCommandName,FCommandText,FNavigateUrl,FParentID,FIndex,FUsed) VALUES ('MonthEnd',N'月末结账','',0,4,1)
INSERT INTO t_menu_tvw_udf_command (FCommandName,FCommandText,FNavigateUrl,FParentID,FIndex,FUsed) VALUES ('CreateAccountDB',N'年度结转','',0,5,1)
INSERT INTO t_menu_tvw_udf_command (FCommandName,FCommandText,FNavigateUrl,FParentID,FIndex,FUsed) VALUES ('cmdSavePointStock',N'下发盘点数据','',0,6,1)
-- ---------------------------------------------------------------- the warehouse program's own definitions
-- What ModMain and the program's forms name, as the designer writes it. Each group's inserts give the values that
-- matter; the UPDATE after them leaves the other columns of its table empty (text '', numbers and flags 0), as the
-- designer's save writes a new row.
-- Basic-data classes (under 基础设置, 基础资料): 01 departments, 02 employees, 03 storages, 04 goods, 05 suppliers,
-- 06 clients; the five properties of a new class, the short name and the spell code the program fills
-- (BaseEvent_BasicItemPropChanged); FCode numbered automatically (t_DBKey).
INSERT INTO t_ItemClass (FItemClassID,FParentID,FIndex,FName,FSQLTableName,FVisible,FRetrieveAtOpen,FAllowGroup,FGroupTableName,FNodeKeyLength) VALUES ('01',0,1,N'部门','Base_Dept',1,1,1,'t_ItemGroup',2)
INSERT INTO t_ItemClass (FItemClassID,FParentID,FIndex,FName,FSQLTableName,FVisible,FRetrieveAtOpen,FAllowGroup,FGroupTableName,FNodeKeyLength) VALUES ('02',0,2,N'职员','t_Employee',1,1,1,'t_ItemGroup',2)
INSERT INTO t_ItemClass (FItemClassID,FParentID,FIndex,FName,FSQLTableName,FVisible,FRetrieveAtOpen,FAllowGroup,FGroupTableName,FNodeKeyLength) VALUES ('03',0,3,N'仓库','Base_Storage',1,1,1,'t_ItemGroup',2)
INSERT INTO t_ItemClass (FItemClassID,FParentID,FIndex,FName,FSQLTableName,FVisible,FRetrieveAtOpen,FAllowGroup,FGroupTableName,FNodeKeyLength) VALUES ('04',0,4,N'商品','Base_Materiel',1,1,1,'t_ItemGroup',2)
INSERT INTO t_ItemClass (FItemClassID,FParentID,FIndex,FName,FSQLTableName,FVisible,FRetrieveAtOpen,FAllowGroup,FGroupTableName,FNodeKeyLength) VALUES ('05',0,5,N'供应商','Base_Provider',1,1,1,'t_ItemGroup',2)
INSERT INTO t_ItemClass (FItemClassID,FParentID,FIndex,FName,FSQLTableName,FVisible,FRetrieveAtOpen,FAllowGroup,FGroupTableName,FNodeKeyLength) VALUES ('06',0,6,N'客户','Base_Client',1,1,1,'t_ItemGroup',2)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('01',1,N'内码','FID',N'整数','',N'1.基本资料',0,1,0,0,1,0,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FSrcTable,FSrcField,FDisplayField,FFilterField) VALUES ('01',2,N'上级组','FParentID',N'整数','',N'1.基本资料',0,1,1,1,1,1,0,1,0,'t_ItemGroup','FID','FName','FCode')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('01',3,N'代码','FCode',N'文本','50',N'1.基本资料',0,1,1,1,1,0,1,0,1,N'自动')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('01',4,N'名称','FName',N'文本','255',N'1.基本资料',0,1,1,1,1,1,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('01',5,N'禁用','FDisabled',N'逻辑','',N'1.基本资料',0,1,0,0,1,0,0,1,0,'0')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('02',1,N'内码','FID',N'整数','',N'1.基本资料',0,1,0,0,1,0,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FSrcTable,FSrcField,FDisplayField,FFilterField) VALUES ('02',2,N'上级组','FParentID',N'整数','',N'1.基本资料',0,1,1,1,1,1,0,1,0,'t_ItemGroup','FID','FName','FCode')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('02',3,N'代码','FCode',N'文本','50',N'1.基本资料',0,1,1,1,1,0,1,0,1,N'自动')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('02',4,N'名称','FName',N'文本','255',N'1.基本资料',0,1,1,1,1,1,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('02',5,N'禁用','FDisabled',N'逻辑','',N'1.基本资料',0,1,0,0,1,0,0,1,0,'0')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('02',6,N'拼音码','FName_Spell',N'文本','255',N'1.基本资料',2,1,1,1,1,0,0,1,0)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('03',1,N'内码','FID',N'整数','',N'1.基本资料',0,1,0,0,1,0,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FSrcTable,FSrcField,FDisplayField,FFilterField) VALUES ('03',2,N'上级组','FParentID',N'整数','',N'1.基本资料',0,1,1,1,1,1,0,1,0,'t_ItemGroup','FID','FName','FCode')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('03',3,N'代码','FCode',N'文本','50',N'1.基本资料',0,1,1,1,1,0,1,0,1,N'自动')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('03',4,N'名称','FName',N'文本','255',N'1.基本资料',0,1,1,1,1,1,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('03',5,N'禁用','FDisabled',N'逻辑','',N'1.基本资料',0,1,0,0,1,0,0,1,0,'0')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('04',1,N'内码','FID',N'整数','',N'1.基本资料',0,1,0,0,1,0,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FSrcTable,FSrcField,FDisplayField,FFilterField) VALUES ('04',2,N'上级组','FParentID',N'整数','',N'1.基本资料',0,1,1,1,1,1,0,1,0,'t_ItemGroup','FID','FName','FCode')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('04',3,N'代码','FCode',N'文本','50',N'1.基本资料',0,1,1,1,1,0,1,0,1,N'自动')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('04',4,N'名称','FName',N'文本','255',N'1.基本资料',0,1,1,1,1,1,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('04',5,N'禁用','FDisabled',N'逻辑','',N'1.基本资料',0,1,0,0,1,0,0,1,0,'0')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('04',6,N'拼音码','FName_Spell',N'文本','255',N'1.基本资料',2,1,1,1,1,0,0,1,0)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('05',1,N'内码','FID',N'整数','',N'1.基本资料',0,1,0,0,1,0,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FSrcTable,FSrcField,FDisplayField,FFilterField) VALUES ('05',2,N'上级组','FParentID',N'整数','',N'1.基本资料',0,1,1,1,1,1,0,1,0,'t_ItemGroup','FID','FName','FCode')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('05',3,N'代码','FCode',N'文本','50',N'1.基本资料',0,1,1,1,1,0,1,0,1,N'自动')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('05',4,N'名称','FName',N'文本','255',N'1.基本资料',0,1,1,1,1,1,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('05',5,N'禁用','FDisabled',N'逻辑','',N'1.基本资料',0,1,0,0,1,0,0,1,0,'0')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('05',6,N'简称','FShortName',N'文本','255',N'1.基本资料',2,1,1,1,1,0,0,1,0)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('05',7,N'拼音码','FName_Spell',N'文本','255',N'1.基本资料',2,1,1,1,1,0,0,1,0)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('06',1,N'内码','FID',N'整数','',N'1.基本资料',0,1,0,0,1,0,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FSrcTable,FSrcField,FDisplayField,FFilterField) VALUES ('06',2,N'上级组','FParentID',N'整数','',N'1.基本资料',0,1,1,1,1,1,0,1,0,'t_ItemGroup','FID','FName','FCode')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('06',3,N'代码','FCode',N'文本','50',N'1.基本资料',0,1,1,1,1,0,1,0,1,N'自动')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('06',4,N'名称','FName',N'文本','255',N'1.基本资料',0,1,1,1,1,1,1,0,1)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput,FDefaultValue) VALUES ('06',5,N'禁用','FDisabled',N'逻辑','',N'1.基本资料',0,1,0,0,1,0,0,1,0,'0')
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('06',6,N'简称','FShortName',N'文本','255',N'1.基本资料',2,1,1,1,1,0,0,1,0)
INSERT INTO t_ItemPropDesc (FItemClassID,FIndex,FName,FSQLColumnName,FDataType,FSize,FPageName,FPropType,FFilter,FVisible,FEditable,FAllowBatchModi,FIsCopy,FUnique,FAllowNull,FMustInput) VALUES ('06',7,N'拼音码','FName_Spell',N'文本','255',N'1.基本资料',2,1,1,1,1,0,0,1,0)
INSERT INTO t_DBKey (FTableName,FFieldName,FFieldType,FFormat,FMaxKey) VALUES ('Base_Dept','FCode',1,'','0')
INSERT INTO t_DBKey (FTableName,FFieldName,FFieldType,FFormat,FMaxKey) VALUES ('t_Employee','FCode',1,'','0')
INSERT INTO t_DBKey (FTableName,FFieldName,FFieldType,FFormat,FMaxKey) VALUES ('Base_Storage','FCode',1,'','0')
INSERT INTO t_DBKey (FTableName,FFieldName,FFieldType,FFormat,FMaxKey) VALUES ('Base_Materiel','FCode',1,'','0')
INSERT INTO t_DBKey (FTableName,FFieldName,FFieldType,FFormat,FMaxKey) VALUES ('Base_Provider','FCode',1,'','0')
INSERT INTO t_DBKey (FTableName,FFieldName,FFieldType,FFormat,FMaxKey) VALUES ('Base_Client','FCode',1,'','0')
UPDATE t_ItemClass SET FParentID=isnull(FParentID,0),FItemClassID=isnull(FItemClassID,''),FIndex=isnull(FIndex,0),FName=isnull(FName,''),FComment=isnull(FComment,''),FModifier=isnull(FModifier,''),FSQLTableName=isnull(FSQLTableName,''),FVisible=isnull(FVisible,0),FProtect=isnull(FProtect,0),FType=isnull(FType,0),FUpdateType=isnull(FUpdateType,0),FCodeType=isnull(FCodeType,0),FDataStyle=isnull(FDataStyle,0),FUseFreeEditForm=isnull(FUseFreeEditForm,0),FRetrieveAtOpen=isnull(FRetrieveAtOpen,0),FAllowGroup=isnull(FAllowGroup,0),FGroupTableName=isnull(FGroupTableName,''),FDataMustAtLeaf=isnull(FDataMustAtLeaf,0),FRecordViewProtect=isnull(FRecordViewProtect,0),FFixedAttachFilter=isnull(FFixedAttachFilter,''),FNodeKeyLength=isnull(FNodeKeyLength,0),FGroupLevels=isnull(FGroupLevels,0),FGroupCodeRule=isnull(FGroupCodeRule,''),FGroupNodeFormat=isnull(FGroupNodeFormat,''),FGroupAloneProtect=isnull(FGroupAloneProtect,0),FGroupAddableUsers=isnull(FGroupAddableUsers,''),FGroupEditableUsers=isnull(FGroupEditableUsers,''),FGroupDelableUsers=isnull(FGroupDelableUsers,''),FViewableUsers=isnull(FViewableUsers,''),FAddableUsers=isnull(FAddableUsers,''),FEditableUsers=isnull(FEditableUsers,''),FLogicDelableUsers=isnull(FLogicDelableUsers,''),FDelableUsers=isnull(FDelableUsers,''),FCheckActive=isnull(FCheckActive,0),FCheckableUsers=isnull(FCheckableUsers,''),FUnCheckableUsers=isnull(FUnCheckableUsers,''),FEditableAfterCheck=isnull(FEditableAfterCheck,0),FDelableAfterCheck=isnull(FDelableAfterCheck,0),FCodeFormat=isnull(FCodeFormat,'')
UPDATE t_ItemPropDesc SET FItemClassID=isnull(FItemClassID,''),FIndex=isnull(FIndex,0),FName=isnull(FName,''),FComment=isnull(FComment,''),FSQLColumnName=isnull(FSQLColumnName,''),FDataType=isnull(FDataType,''),FSize=isnull(FSize,''),FDefault=isnull(FDefault,''),FDefaultValue=isnull(FDefaultValue,''),FEditMask=isnull(FEditMask,''),FFormat=isnull(FFormat,''),FSrcTable=isnull(FSrcTable,''),FSrcField=isnull(FSrcField,''),FSrcFilter=isnull(FSrcFilter,''),FDisplayField=isnull(FDisplayField,''),FFilterField=isnull(FFilterField,''),FPageName=isnull(FPageName,''),FPropType=isnull(FPropType,0),FFilter=isnull(FFilter,0),FVisible=isnull(FVisible,0),FVisibleExpress=isnull(FVisibleExpress,''),FEditable=isnull(FEditable,0),FEditableExpress=isnull(FEditableExpress,''),FAllowBatchModi=isnull(FAllowBatchModi,0),FIsCopy=isnull(FIsCopy,0),FUnique=isnull(FUnique,0),FAllowNull=isnull(FAllowNull,0),FMustInput=isnull(FMustInput,0),FExpress=isnull(FExpress,''),FValidExpress=isnull(FValidExpress,''),FValidMessage=isnull(FValidMessage,''),FDynFixedAttachFilter=isnull(FDynFixedAttachFilter,''),FDynTempAttachFilter=isnull(FDynTempAttachFilter,''),FProtect=isnull(FProtect,0),FRelDataProtectMap=isnull(FRelDataProtectMap,0),FEditorType=isnull(FEditorType,0),FAutoPostBack=isnull(FAutoPostBack,0),FImageStoreType=isnull(FImageStoreType,0),FImageServerStorePath=isnull(FImageServerStorePath,''),FColumnInfo=isnull(FColumnInfo,''),FViewableUsers=isnull(FViewableUsers,''),FEditableUsers=isnull(FEditableUsers,'')
-- Bill templates (under 管理模块 and 批量处理), one check level, numbered by FCodeFormat. Head: number, date
-- (today on a new bill), the fields the program reads, and the state fields the commands set (not saved by the
-- window); lines: the key, then the columns the program reads and writes. The count bill (CheckBill) has the
-- program's commands cmdGetPointStock, cmdReadAccount and cmdReadInput (BillEvent_CommandClick); its approval
-- makes the loss bill (LossBill).
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('SaleOutput',N'销售出库单',0,0,1,1,'Bill_SaleOutput_Base','Select Bill_SaleOutput_Base.* From Bill_SaleOutput_Base','XS####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('YieldOutput',N'生产出库单',0,0,2,1,'Bill_YieldOutput_Base','Select Bill_YieldOutput_Base.* From Bill_YieldOutput_Base','SC####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('OtherOutput',N'其他出库单',0,0,3,1,'Bill_OtherOutput_Base','Select Bill_OtherOutput_Base.* From Bill_OtherOutput_Base','QT####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('MoveBill',N'调拨单',0,0,4,1,'Bill_Move_Base','Select Bill_Move_Base.* From Bill_Move_Base','DB####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('TJD',N'调价单',0,0,5,1,'Bill_TJD_Base','Select Bill_TJD_Base.* From Bill_TJD_Base','TJ####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('CheckBill',N'盘点单',0,0,6,1,'Bill_StorageCheck_Base','Select Bill_StorageCheck_Base.* From Bill_StorageCheck_Base','PD####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('CheckInputBill',N'盘点录入单',0,0,7,1,'Bill_StorageCheckInput_Base','Select Bill_StorageCheckInput_Base.* From Bill_StorageCheckInput_Base','PL####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_form (FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FUpdateTableName,FSourceString,FCodeFormat,FMultiData,FFinalCheckLevel,FWidth,FHeight,FPageWidth,FPageHeight,FBackColor) VALUES ('LossBill',N'损溢单',0,0,8,1,'Bill_Loss_Base','Select Bill_Loss_Base.* From Bill_Loss_Base','SY####',1,1,740,480,720,440,-986896)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('SaleOutput','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('SaleOutput','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('SaleOutput','TextBox','FStorageID','FStorageID',N'仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('SaleOutput','TextBox','FPeriod','FPeriod',N'期间',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('SaleOutput','CheckBox','FDisabled','FDisabled',N'作废',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('SaleOutput','CheckBox','FCheck1','FCheck1',N'审核',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('SaleOutput','TextBox','FChecker1','FChecker1',N'审核人',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('SaleOutput','TextBox','FBillID','FBillID',N'内码',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('YieldOutput','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('YieldOutput','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('YieldOutput','TextBox','FStorageID','FStorageID',N'仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('YieldOutput','TextBox','FPeriod','FPeriod',N'期间',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('YieldOutput','CheckBox','FDisabled','FDisabled',N'作废',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('YieldOutput','CheckBox','FCheck1','FCheck1',N'审核',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('YieldOutput','TextBox','FChecker1','FChecker1',N'审核人',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('YieldOutput','TextBox','FBillID','FBillID',N'内码',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('OtherOutput','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('OtherOutput','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('OtherOutput','TextBox','FStorageID','FStorageID',N'仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('OtherOutput','TextBox','FPeriod','FPeriod',N'期间',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('OtherOutput','CheckBox','FDisabled','FDisabled',N'作废',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('OtherOutput','CheckBox','FCheck1','FCheck1',N'审核',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('OtherOutput','TextBox','FChecker1','FChecker1',N'审核人',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('OtherOutput','TextBox','FBillID','FBillID',N'内码',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('MoveBill','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('MoveBill','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('MoveBill','TextBox','FStorageOutID','FStorageOutID',N'调出仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'调出仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('MoveBill','TextBox','FStorageInID','FStorageInID',N'调入仓库',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'调入仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('MoveBill','TextBox','FPeriod','FPeriod',N'期间',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('MoveBill','CheckBox','FDisabled','FDisabled',N'作废',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('MoveBill','CheckBox','FCheck1','FCheck1',N'审核',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('MoveBill','TextBox','FChecker1','FChecker1',N'审核人',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('MoveBill','TextBox','FBillID','FBillID',N'内码',1,460,70,215,21,8,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('TJD','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('TJD','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('TJD','TextBox','FStorageID','FStorageID',N'仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('TJD','TextBox','FPeriod','FPeriod',N'期间',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('TJD','CheckBox','FDisabled','FDisabled',N'作废',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('TJD','CheckBox','FCheck1','FCheck1',N'审核',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('TJD','TextBox','FChecker1','FChecker1',N'审核人',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('TJD','TextBox','FBillID','FBillID',N'内码',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckBill','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('CheckBill','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckBill','TextBox','FStorageID','FStorageID',N'仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('CheckBill','DatePicker','FMakeDate','FMakeDate',N'制单日期',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'制单日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckBill','TextBox','FLossBillID','FLossBillID',N'损溢单',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'损溢单','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckBill','TextBox','FPeriod','FPeriod',N'期间',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('CheckBill','CheckBox','FDisabled','FDisabled',N'作废',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('CheckBill','CheckBox','FCheck1','FCheck1',N'审核',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckBill','TextBox','FChecker1','FChecker1',N'审核人',1,460,70,215,21,8,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('CheckBill','TextBox','FBillID','FBillID',N'内码',1,10,100,215,21,9,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckInputBill','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('CheckInputBill','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckInputBill','TextBox','FStorageID','FStorageID',N'仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckInputBill','TextBox','FPeriod','FPeriod',N'期间',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('CheckInputBill','CheckBox','FDisabled','FDisabled',N'作废',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('CheckInputBill','CheckBox','FCheck1','FCheck1',N'审核',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('CheckInputBill','TextBox','FChecker1','FChecker1',N'审核人',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('CheckInputBill','TextBox','FBillID','FBillID',N'内码',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('LossBill','TextBox','FBillNo','FBillNo',N'单号',1,10,10,215,21,0,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'单号','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('LossBill','DatePicker','FDate','FDate',N'日期',1,235,10,215,21,1,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('LossBill','TextBox','FStorageID','FStorageID',N'仓库',1,460,10,215,21,2,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,1,1,1,1,N'仓库','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('LossBill','TextBox','FMaker','FMaker',N'制单人',1,10,40,215,21,3,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'制单人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FDefaultValue) VALUES ('LossBill','DatePicker','FMakeDate','FMakeDate',N'制单日期',1,235,40,215,21,4,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,3,1,1,1,1,1,N'制单日期','@Date')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('LossBill','TextBox','FRemark','FRemark',N'备注',1,460,40,215,21,5,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,1,1,1,1,N'备注','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('LossBill','TextBox','FPeriod','FPeriod',N'期间',1,10,70,215,21,6,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'期间','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('LossBill','CheckBox','FDisabled','FDisabled',N'作废',1,235,70,215,21,7,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'作废')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript) VALUES ('LossBill','CheckBox','FCheck1','FCheck1',N'审核',1,460,70,215,21,8,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,1,0,1,0,1,N'审核')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2) VALUES ('LossBill','TextBox','FChecker1','FChecker1',N'审核人',1,10,100,215,21,9,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,1,1,0,1,0,1,N'审核人','32767','0')
INSERT INTO t_m_ctl_base (FTemplateID,FCtlClass,FName,FFieldName,FLabelText,FShowLabel,FLeft,FTop,FWidth,FHeight,FTabIndex,FFont,FLabelFont,FForeColor,FLabelForeColor,FBackColor,FDataType,FVisible,FEditable,FEnabled,FUpdate,FPrint,FDescript,FValue1,FValue2,FDBKey,FIsCopy) VALUES ('LossBill','TextBox','FBillID','FBillID',N'内码',1,235,100,215,21,10,N'宋体, 9pt',N'宋体, 9pt',-16777216,-16777216,-1,2,0,0,1,1,0,N'内码','32767','0',1,0)
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('SaleOutput',0,'Lines','Bill_SaleOutput_Detail','Select Bill_SaleOutput_Detail.* From Bill_SaleOutput_Detail Where Bill_SaleOutput_Detail.FBillID=@ Order By Bill_SaleOutput_Detail.FOrder',10,110,665,330,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('YieldOutput',0,'Lines','Bill_YieldOutput_Detail','Select Bill_YieldOutput_Detail.* From Bill_YieldOutput_Detail Where Bill_YieldOutput_Detail.FBillID=@ Order By Bill_YieldOutput_Detail.FOrder',10,110,665,330,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('OtherOutput',0,'Lines','Bill_OtherOutput_Detail','Select Bill_OtherOutput_Detail.* From Bill_OtherOutput_Detail Where Bill_OtherOutput_Detail.FBillID=@ Order By Bill_OtherOutput_Detail.FOrder',10,110,665,330,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('MoveBill',0,'Lines','Bill_Move_Detail','Select Bill_Move_Detail.* From Bill_Move_Detail Where Bill_Move_Detail.FBillID=@ Order By Bill_Move_Detail.FOrder',10,110,665,330,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('TJD',0,'Lines','Bill_TJD_Detail','Select Bill_TJD_Detail.* From Bill_TJD_Detail Where Bill_TJD_Detail.FBillID=@ Order By Bill_TJD_Detail.FOrder',10,110,665,330,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('CheckBill',0,'Lines','Bill_StorageCheck_Detail','Select Bill_StorageCheck_Detail.* From Bill_StorageCheck_Detail Where Bill_StorageCheck_Detail.FBillID=@ Order By Bill_StorageCheck_Detail.FOrder',10,110,665,330,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('CheckInputBill',0,'Lines','Bill_StorageCheckInput_Detail','Select Bill_StorageCheckInput_Detail.* From Bill_StorageCheckInput_Detail Where Bill_StorageCheckInput_Detail.FBillID=@ Order By Bill_StorageCheckInput_Detail.FOrder',10,110,665,330,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_grid (FTemplateID,FGridID,FName,FUpdateTableName,FSourceString,FLeft,FTop,FWidth,FHeight,FFont,FAllowUpdate,FAllowEdit,FVisible,FShowCaption,FShowRowNumber,FRowNumberColWidth,FDescript) VALUES ('LossBill',0,'Lines','Bill_Loss_Detail','Select Bill_Loss_Detail.* From Bill_Loss_Detail Where Bill_Loss_Detail.FBillID=@ Order By Bill_Loss_Detail.FOrder',10,140,665,300,N'宋体, 9pt',1,1,1,1,1,30,N'明细')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('SaleOutput',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('SaleOutput',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('SaleOutput',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('SaleOutput',0,3,'FMaterielCode','FMaterielCode',N'商品代码',80,1,1,1,0,1,1,-1,-16777216,'',N'商品代码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('SaleOutput',0,4,'FNumber','FNumber',N'数量',80,1,1,1,0,2,1,-1,-16777216,'',N'数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('YieldOutput',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('YieldOutput',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('YieldOutput',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('YieldOutput',0,3,'FMaterielCode','FMaterielCode',N'商品代码',80,1,1,1,0,1,1,-1,-16777216,'',N'商品代码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('YieldOutput',0,4,'FNumber','FNumber',N'数量',80,1,1,1,0,2,1,-1,-16777216,'',N'数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('OtherOutput',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('OtherOutput',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('OtherOutput',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('OtherOutput',0,3,'FMaterielCode','FMaterielCode',N'商品代码',80,1,1,1,0,1,1,-1,-16777216,'',N'商品代码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('OtherOutput',0,4,'FNumber','FNumber',N'数量',80,1,1,1,0,2,1,-1,-16777216,'',N'数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('MoveBill',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('MoveBill',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('MoveBill',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('MoveBill',0,3,'FNumber','FNumber',N'数量',80,1,1,1,0,2,1,-1,-16777216,'',N'数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('TJD',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('TJD',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('TJD',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('TJD',0,3,'FNumber','FNumber',N'数量',80,1,1,1,0,2,1,-1,-16777216,'',N'数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,3,'FAccountNumber','FAccountNumber',N'帐面数量',80,1,1,1,0,2,1,-1,-16777216,'',N'帐面数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,4,'FAccountMoney','FAccountMoney',N'帐面金额',80,1,1,1,0,2,1,-1,-16777216,'',N'帐面金额')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,5,'FStockNumber','FStockNumber',N'实盘数量',80,1,1,1,0,2,1,-1,-16777216,'',N'实盘数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,6,'FStockMoney','FStockMoney',N'实盘金额',80,1,1,1,0,2,1,-1,-16777216,'',N'实盘金额')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,7,'FPrice','FPrice',N'单价',80,1,1,1,0,2,1,-1,-16777216,'',N'单价')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,8,'FMarginNumber','FMarginNumber',N'盈亏数量',80,1,0,1,0,2,1,-1,-16777216,'FStockNumber-FAccountNumber',N'盈亏数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckBill',0,9,'FMarginMoney','FMarginMoney',N'盈亏金额',80,1,0,1,0,2,1,-1,-16777216,'FStockMoney-FAccountMoney',N'盈亏金额')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckInputBill',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckInputBill',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckInputBill',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckInputBill',0,3,'FNumber','FNumber',N'数量',80,1,1,1,0,2,1,-1,-16777216,'',N'数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('CheckInputBill',0,4,'FMoney','FMoney',N'金额',80,1,1,1,0,2,1,-1,-16777216,'',N'金额')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('LossBill',0,0,'FBillID','FBillID',N'内码',80,0,1,1,1,2,1,-1,-16777216,'',N'内码')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('LossBill',0,1,'FOrder','FOrder',N'行号',80,0,1,1,1,2,1,-1,-16777216,'',N'行号')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('LossBill',0,2,'FMaterielID','FMaterielID',N'商品',80,1,1,1,0,2,1,-1,-16777216,'',N'商品')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('LossBill',0,3,'FNumber','FNumber',N'数量',80,1,1,1,0,2,1,-1,-16777216,'',N'数量')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('LossBill',0,4,'FPrice','FPrice',N'单价',80,1,1,1,0,2,1,-1,-16777216,'',N'单价')
INSERT INTO t_m_ctl_gridcol (FTemplateID,FGridID,FIndex,FName,FFieldName,FCaption,FWidth,FVisible,FAllowEdit,FUpdate,FDBKey,FFieldType,FPrint,FBackColor,FForeColor,FExpression,FDescript) VALUES ('LossBill',0,5,'FMoney','FMoney',N'金额',80,1,1,1,0,2,1,-1,-16777216,'',N'金额')
INSERT INTO t_m_Command (FTemplateID,FIndex,FCommandName,FCommandText,FMenuText,FButtonText,FToolTipText,FUsed,FCommandClass,FInMenuBar,FMenuIndex,FButtonIndex) VALUES ('CheckBill',1,'cmdGetPointStock',N'读取盘点商品',N'读取盘点商品',N'读盘点商品',N'读取盘点商品',1,0,1,20,30)
INSERT INTO t_m_Command (FTemplateID,FIndex,FCommandName,FCommandText,FMenuText,FButtonText,FToolTipText,FUsed,FCommandClass,FInMenuBar,FMenuIndex,FButtonIndex) VALUES ('CheckBill',2,'cmdReadAccount',N'读取帐面库存',N'读取帐面库存',N'读帐面数',N'读取帐面库存',1,0,1,21,31)
INSERT INTO t_m_Command (FTemplateID,FIndex,FCommandName,FCommandText,FMenuText,FButtonText,FToolTipText,FUsed,FCommandClass,FInMenuBar,FMenuIndex,FButtonIndex) VALUES ('CheckBill',3,'cmdReadInput',N'读取盘点录入',N'读取盘点录入',N'读录入数',N'读取盘点录入',1,0,1,22,32)
UPDATE t_m_form SET FActiveEditorBeginNew=isnull(FActiveEditorBeginNew,''),FBackColor=isnull(FBackColor,0),FClass=isnull(FClass,0),FClosedChkLevel=isnull(FClosedChkLevel,0),FCodeFormat=isnull(FCodeFormat,''),FComment=isnull(FComment,''),FEditableAfterCheck1=isnull(FEditableAfterCheck1,0),FEditableAfterCheck2=isnull(FEditableAfterCheck2,0),FEditableAfterCheck3=isnull(FEditableAfterCheck3,0),FEditableAfterCheck4=isnull(FEditableAfterCheck4,0),FEditableAfterDisabled=isnull(FEditableAfterDisabled,0),FFinalCheckLevel=isnull(FFinalCheckLevel,0),FFixedAttachFilter=isnull(FFixedAttachFilter,''),FFixedWindow=isnull(FFixedWindow,0),FHeight=isnull(FHeight,0),FIndex=isnull(FIndex,0),FListDefOrderBy=isnull(FListDefOrderBy,''),FListRetrieveAfterOpen=isnull(FListRetrieveAfterOpen,0),FMaxKey=isnull(FMaxKey,''),FModel=isnull(FModel,0),FModification=isnull(FModification,0),FMultiData=isnull(FMultiData,0),FPageDirection=isnull(FPageDirection,''),FPageHeight=isnull(FPageHeight,0),FPageName=isnull(FPageName,''),FPageWidth=isnull(FPageWidth,0),FParentID=isnull(FParentID,0),FProtect=isnull(FProtect,0),FScaleControlStyle=isnull(FScaleControlStyle,0),FSourceString=isnull(FSourceString,''),FTempAttachFilter=isnull(FTempAttachFilter,''),FTemplateID=isnull(FTemplateID,''),FTemplateName=isnull(FTemplateName,''),FUpdateTableName=isnull(FUpdateTableName,''),FUserSourceString=isnull(FUserSourceString,''),FViewableUsers=isnull(FViewableUsers,''),FVisible=isnull(FVisible,0),FWidth=isnull(FWidth,0)
UPDATE t_m_ctl_base SET FAnchor=isnull(FAnchor,0),FAttachFilter=isnull(FAttachFilter,''),FBackColor=isnull(FBackColor,0),FBorderStyle=isnull(FBorderStyle,0),FColumnInfo=isnull(FColumnInfo,''),FComboAutoRowsHeight=isnull(FComboAutoRowsHeight,0),FComboStyle=isnull(FComboStyle,0),FCtlClass=isnull(FCtlClass,''),FDataType=isnull(FDataType,0),FDBKey=isnull(FDBKey,0),FDefaultValue=isnull(FDefaultValue,''),FDescript=isnull(FDescript,''),FDisplayField=isnull(FDisplayField,''),FDynFixedAttachFilter=isnull(FDynFixedAttachFilter,''),FDynTempAttachFilter=isnull(FDynTempAttachFilter,''),FEditable=isnull(FEditable,0),FEditableExpress=isnull(FEditableExpress,''),FEditableUsers=isnull(FEditableUsers,''),FEditMask=isnull(FEditMask,''),FEditorType=isnull(FEditorType,0),FEnabled=isnull(FEnabled,0),FExpression=isnull(FExpression,''),FFieldName=isnull(FFieldName,''),FFilter=isnull(FFilter,0),FFilterAttachFilter=isnull(FFilterAttachFilter,''),FFilterField=isnull(FFilterField,''),FFilterIndex=isnull(FFilterIndex,0),FFilterTempAttachFilter=isnull(FFilterTempAttachFilter,''),FFont=isnull(FFont,''),FForeColor=isnull(FForeColor,0),FFormat=isnull(FFormat,''),FHeight=isnull(FHeight,0),FIsCopy=isnull(FIsCopy,0),FLabelAlign=isnull(FLabelAlign,0),FLabelFont=isnull(FLabelFont,''),FLabelForeColor=isnull(FLabelForeColor,0),FLabelText=isnull(FLabelText,''),FLeft=isnull(FLeft,0),FMultiLine=isnull(FMultiLine,0),FMustInput=isnull(FMustInput,0),FMustInputExpress=isnull(FMustInputExpress,''),FName=isnull(FName,''),FOpenDropDownStyle=isnull(FOpenDropDownStyle,0),FParent=isnull(FParent,''),FPrint=isnull(FPrint,0),FProtect=isnull(FProtect,0),FRelationField=isnull(FRelationField,''),FSelActiveByField=isnull(FSelActiveByField,''),FShowLabel=isnull(FShowLabel,0),FSourceString=isnull(FSourceString,''),FSrcField=isnull(FSrcField,''),FSrcTable=isnull(FSrcTable,''),FTabIndex=isnull(FTabIndex,0),FTempAttachFilter=isnull(FTempAttachFilter,''),FTemplateID=isnull(FTemplateID,''),FTextAlign=isnull(FTextAlign,0),FTextField=isnull(FTextField,''),FTop=isnull(FTop,0),FUpdate=isnull(FUpdate,0),FUserValidationString=isnull(FUserValidationString,''),FValidationMessage=isnull(FValidationMessage,''),FValidationString=isnull(FValidationString,''),FValue1=isnull(FValue1,''),FValue2=isnull(FValue2,''),FViewableUsers=isnull(FViewableUsers,''),FVisible=isnull(FVisible,0),FVisibleExpress=isnull(FVisibleExpress,''),FWidth=isnull(FWidth,0)
UPDATE t_m_ctl_grid SET FActiveColBeginNew=isnull(FActiveColBeginNew,''),FAllowEdit=isnull(FAllowEdit,0),FAllowEmpty=isnull(FAllowEmpty,0),FAllowUpdate=isnull(FAllowUpdate,0),FAnchor=isnull(FAnchor,0),FAutoSizeRows=isnull(FAutoSizeRows,0),FBorderStyle=isnull(FBorderStyle,0),FDescript=isnull(FDescript,''),FEditableExpress=isnull(FEditableExpress,''),FEditableUsers=isnull(FEditableUsers,''),FEditDefaultRows=isnull(FEditDefaultRows,0),FFilter=isnull(FFilter,0),FFilterField=isnull(FFilterField,''),FFilterIndex=isnull(FFilterIndex,0),FFont=isnull(FFont,''),FGridID=isnull(FGridID,0),FHeight=isnull(FHeight,0),FHideZero=isnull(FHideZero,0),FIsCopy=isnull(FIsCopy,0),FKeyActionEnter=isnull(FKeyActionEnter,0),FLeft=isnull(FLeft,0),FMustInputExpress=isnull(FMustInputExpress,''),FName=isnull(FName,''),FParent=isnull(FParent,''),FProtect=isnull(FProtect,0),FRelField=isnull(FRelField,''),FRowHeight=isnull(FRowHeight,0),FRowNumberColWidth=isnull(FRowNumberColWidth,0),FSelActiveBy=isnull(FSelActiveBy,''),FSelectionMode=isnull(FSelectionMode,3),FSelSourceString=isnull(FSelSourceString,''),FSelSrcAttachFilter=isnull(FSelSrcAttachFilter,''),FSelSrcTempAttachFilter=isnull(FSelSrcTempAttachFilter,''),FShowCaption=isnull(FShowCaption,0),FShowFooter=isnull(FShowFooter,0),FShowRowNumber=isnull(FShowRowNumber,0),FSourceFilter=isnull(FSourceFilter,''),FSourceString=isnull(FSourceString,''),FTabIndex=isnull(FTabIndex,0),FTemplateID=isnull(FTemplateID,''),FTop=isnull(FTop,0),FUpdateTableName=isnull(FUpdateTableName,''),FViewableUsers=isnull(FViewableUsers,''),FVisible=isnull(FVisible,0),FVisibleExpress=isnull(FVisibleExpress,''),FWidth=isnull(FWidth,0),FrozenCols=isnull(FrozenCols,0),FRowNumberCaption=isnull(FRowNumberCaption,''),FFooterText=isnull(FFooterText,''),FFooterMerging=isnull(FFooterMerging,'')
UPDATE t_m_ctl_gridcol SET FAllowEdit=isnull(FAllowEdit,0),FAttachFilter=isnull(FAttachFilter,''),FAutoReloadData=isnull(FAutoReloadData,0),FBackColor=isnull(FBackColor,0),FCaption=isnull(FCaption,''),FColumnInfo=isnull(FColumnInfo,''),FComboAutoRowsHeight=isnull(FComboAutoRowsHeight,0),FComboStyle=isnull(FComboStyle,0),FDataType=isnull(FDataType,0),FDBKey=isnull(FDBKey,0),FDefaultValue=isnull(FDefaultValue,''),FDescript=isnull(FDescript,''),FDisplayField=isnull(FDisplayField,''),FDynFixedAttachFilter=isnull(FDynFixedAttachFilter,''),FDynTempAttachFilter=isnull(FDynTempAttachFilter,''),FEditableExpress=isnull(FEditableExpress,''),FEditableUsers=isnull(FEditableUsers,''),FEditMask=isnull(FEditMask,''),FEditorType=isnull(FEditorType,0),FExpression=isnull(FExpression,''),FFieldName=isnull(FFieldName,''),FFieldType=isnull(FFieldType,0),FFilter=isnull(FFilter,0),FFilterAttachFilter=isnull(FFilterAttachFilter,''),FFilterField=isnull(FFilterField,''),FFilterIndex=isnull(FFilterIndex,0),FFilterTempAttachFilter=isnull(FFilterTempAttachFilter,''),FFooter1=isnull(FFooter1,''),FFooter2=isnull(FFooter2,''),FFooterMerging=isnull(FFooterMerging,0),FFooterText=isnull(FFooterText,''),FForeColor=isnull(FForeColor,0),FFormat=isnull(FFormat,''),FGridID=isnull(FGridID,0),FHideZero=isnull(FHideZero,0),FIndex=isnull(FIndex,0),FIsCopy=isnull(FIsCopy,0),FMustInput=isnull(FMustInput,0),FMustInputExpress=isnull(FMustInputExpress,''),FName=isnull(FName,''),FOpenDropDownStyle=isnull(FOpenDropDownStyle,0),FParent=isnull(FParent,''),FPrint=isnull(FPrint,0),FProtect=isnull(FProtect,0),FRelationField=isnull(FRelationField,''),FRowNumberCaption=isnull(FRowNumberCaption,''),FrozenCols=isnull(FrozenCols,0),FSelActiveByField=isnull(FSelActiveByField,''),FSourceString=isnull(FSourceString,''),FSrcField=isnull(FSrcField,''),FSrcTable=isnull(FSrcTable,''),FTempAttachFilter=isnull(FTempAttachFilter,''),FTemplateID=isnull(FTemplateID,''),FTextAlign=isnull(FTextAlign,0),FUnique=isnull(FUnique,0),FUpdate=isnull(FUpdate,0),FUserValidationString=isnull(FUserValidationString,''),FValidationExpression=isnull(FValidationExpression,''),FValidationMessage=isnull(FValidationMessage,''),FViewableUsers=isnull(FViewableUsers,''),FVisible=isnull(FVisible,0),FVisibleExpress=isnull(FVisibleExpress,''),FWidth=isnull(FWidth,0)
UPDATE t_m_Command SET FBatchProcessable=isnull(FBatchProcessable,0),FButtonDelimiter=isnull(FButtonDelimiter,0),FButtonIndex=isnull(FButtonIndex,0),FButtonText=isnull(FButtonText,''),FCommandClass=isnull(FCommandClass,0),FCommandDefined=isnull(FCommandDefined,''),FCommandName=isnull(FCommandName,''),FCommandText=isnull(FCommandText,''),FDisabledPrompt=isnull(FDisabledPrompt,''),FDoableUsers=isnull(FDoableUsers,''),FEnabledExpress=isnull(FEnabledExpress,''),FIndex=isnull(FIndex,0),FInMenuBar=isnull(FInMenuBar,0),FMenuDelimiter=isnull(FMenuDelimiter,0),FMenuIndex=isnull(FMenuIndex,0),FMenuText=isnull(FMenuText,''),FProtect=isnull(FProtect,0),FShortCut=isnull(FShortCut,0),FStateCommandName=isnull(FStateCommandName,''),FTemplateID=isnull(FTemplateID,''),FToolTipText=isnull(FToolTipText,''),FType=isnull(FType,0),FUsed=isnull(FUsed,0),FVisibleExpress=isnull(FVisibleExpress,'')
-- The bills' tables in the data dictionary (the bill delete and the designer's 生成对象 read it): one group per bill,
-- the head table first (FOrder 1), then the lines table.
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (11,1,1,111,'Bill_SaleOutput_Base',N'销售出库单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (11,2,2,112,'Bill_SaleOutput_Detail',N'销售出库单明细')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (12,1,1,121,'Bill_YieldOutput_Base',N'生产出库单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (12,2,2,122,'Bill_YieldOutput_Detail',N'生产出库单明细')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (13,1,1,131,'Bill_OtherOutput_Base',N'其他出库单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (13,2,2,132,'Bill_OtherOutput_Detail',N'其他出库单明细')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (14,1,1,141,'Bill_Move_Base',N'调拨单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (14,2,2,142,'Bill_Move_Detail',N'调拨单明细')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (15,1,1,151,'Bill_TJD_Base',N'调价单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (15,2,2,152,'Bill_TJD_Detail',N'调价单明细')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (16,1,1,161,'Bill_StorageCheck_Base',N'盘点单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (16,2,2,162,'Bill_StorageCheck_Detail',N'盘点单明细')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (17,1,1,171,'Bill_StorageCheckInput_Base',N'盘点录入单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (17,2,2,172,'Bill_StorageCheckInput_Detail',N'盘点录入单明细')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (18,1,1,181,'Bill_Loss_Base',N'损溢单')
INSERT INTO t_m_DBTable (FGroupID,FIndex,FOrder,FTableID,FSQLTableName,FName) VALUES (18,2,2,182,'Bill_Loss_Detail',N'损溢单明细')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,4,N'仓库','FStorageID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,5,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,6,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,7,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,8,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,9,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,10,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (111,11,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (112,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (112,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (112,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (112,4,N'商品代码','FMaterielCode','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (112,5,N'数量','FNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,4,N'仓库','FStorageID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,5,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,6,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,7,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,8,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,9,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,10,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (121,11,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (122,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (122,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (122,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (122,4,N'商品代码','FMaterielCode','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (122,5,N'数量','FNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,4,N'仓库','FStorageID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,5,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,6,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,7,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,8,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,9,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,10,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (131,11,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (132,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (132,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (132,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (132,4,N'商品代码','FMaterielCode','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (132,5,N'数量','FNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,4,N'调出仓库','FStorageOutID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,5,N'调入仓库','FStorageInID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,6,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,7,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,8,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,9,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,10,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,11,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (141,12,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (142,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (142,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (142,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (142,4,N'数量','FNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,4,N'仓库','FStorageID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,5,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,6,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,7,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,8,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,9,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,10,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (151,11,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (152,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (152,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (152,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (152,4,N'数量','FNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,4,N'仓库','FStorageID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,5,N'制单日期','FMakeDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,6,N'损溢单','FLossBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,7,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,8,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,9,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,10,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,11,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,12,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (161,13,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,4,N'帐面数量','FAccountNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,5,N'帐面金额','FAccountMoney','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,6,N'实盘数量','FStockNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,7,N'实盘金额','FStockMoney','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,8,N'单价','FPrice','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,9,N'盈亏数量','FMarginNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (162,10,N'盈亏金额','FMarginMoney','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,4,N'仓库','FStorageID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,5,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,6,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,7,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,8,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,9,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,10,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (171,11,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (172,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (172,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (172,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (172,4,N'数量','FNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (172,5,N'金额','FMoney','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,2,N'单号','FBillNo','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,3,N'日期','FDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,4,N'仓库','FStorageID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,5,N'制单人','FMaker','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,6,N'制单日期','FMakeDate','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,7,N'备注','FRemark','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,8,N'期间','FPeriod','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,9,N'作废','FDisabled','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,10,N'审核','FCheck1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,11,N'审核人','FChecker1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,12,N'单据类型','FBillType','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,13,N'审核状态','FCheck','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (181,14,N'审核日期','FCheckDate1','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (182,1,N'内码','FBillID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (182,2,N'行号','FOrder','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (182,3,N'商品','FMaterielID','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (182,4,N'数量','FNumber','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (182,5,N'单价','FPrice','')
INSERT INTO t_m_DBField (FTableID,FIndex,FName,FSQLColumnName,FSrcTable) VALUES (182,6,N'金额','FMoney','')
-- The field types the designer's object builder reads (文本 unless set here).
UPDATE t_m_DBField SET FDataType=N'整数' WHERE FSQLColumnName IN ('FBillID','FOrder','FCheck','FMaterielID','FStorageID','FStorageOutID','FStorageInID','FLossBillID')
UPDATE t_m_DBField SET FDataType=N'实数' WHERE FSQLColumnName IN ('FNumber','FPrice','FMoney','FStockNumber','FStockMoney','FAccountNumber','FAccountMoney','FMarginNumber','FMarginMoney')
UPDATE t_m_DBField SET FDataType=N'日期' WHERE FSQLColumnName IN ('FDate','FMakeDate','FCheckDate1')
UPDATE t_m_DBField SET FDataType=N'逻辑' WHERE FSQLColumnName IN ('FDisabled','FCheck1')
-- The custom data "PointStock" the count bill's cmdGetPointStock selects from: the stock pushed out for counting
-- (Materiel_Stock_Check) of the bill's storage, with the goods' code and name (the two tables joined by the where rule
-- of FMaterielID); the figures go to the lines' book columns.
INSERT INTO t_r_sql_query (FQueryID,FQueryType,FQueryName,FParentID,FIndex,FComment) VALUES ('PointStock',1,N'盘点商品',0,1,'')
INSERT INTO t_r_sql_query_table (FQueryID,FQueryType,FIndex,FTableName,FTableAlias) VALUES ('PointStock',1,1,'Materiel_Stock_Check','a')
INSERT INTO t_r_sql_query_table (FQueryID,FQueryType,FIndex,FTableName,FTableAlias) VALUES ('PointStock',1,2,'Base_Materiel','m')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FFilter,FSort,FWhereRule) VALUES ('PointStock',1,1,'a','FMaterielID','',N'商品',2,1,0,1,'','=m.FID')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FFilter,FSort,FWhereRule) VALUES ('PointStock',1,2,'m','FCode','',N'商品代码',1,1,1,1,'1','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FFilter,FSort,FWhereRule) VALUES ('PointStock',1,3,'m','FName','',N'商品名称',1,1,1,1,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FFilter,FSort,FWhereRule) VALUES ('PointStock',1,4,'a','FDate','',N'下发日期',3,1,1,1,'2','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FFilter,FSort,FWhereRule) VALUES ('PointStock',1,5,'a','FStockNumber','FAccountNumber',N'帐面数量',2,1,1,1,'','')
INSERT INTO t_r_sql_query_field (FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FFilter,FSort,FWhereRule) VALUES ('PointStock',1,6,'a','FStockMoney','FAccountMoney',N'帐面金额',2,1,1,1,'','')
UPDATE t_r_sql_query_field SET FCaption=isnull(FCaption,''),FColumnInfo=isnull(FColumnInfo,''),FDataType=isnull(FDataType,0),FDisplayField=isnull(FDisplayField,''),FEditMask=isnull(FEditMask,''),FFieldAlias=isnull(FFieldAlias,''),FFieldName=isnull(FFieldName,''),FFilter=isnull(FFilter,0),FFilterField=isnull(FFilterField,''),FGroup=isnull(FGroup,''),FIndex=isnull(FIndex,0),FOutPut=isnull(FOutPut,0),FProtect=isnull(FProtect,0),FQueryID=isnull(FQueryID,''),FQueryType=isnull(FQueryType,0),FSort=isnull(FSort,''),FSourceString=isnull(FSourceString,''),FSrcEditorType=isnull(FSrcEditorType,0),FSrcField=isnull(FSrcField,''),FSrcTable=isnull(FSrcTable,''),FTableAlias=isnull(FTableAlias,''),FViewableUsers=isnull(FViewableUsers,''),FVisible=isnull(FVisible,0),FVisibleExpress=isnull(FVisibleExpress,''),FWhereRule=isnull(FWhereRule,'')
-- Public values (EasyUser.ReadPublicValue) of the approval of stock out bills (BillEvent_BeforeCheck1): negative stock
-- allowed, without a prompt.
INSERT INTO t_r_syspara (FKey,FName,FValue,FVisible) VALUES (N'Allow负库存',N'允许负库存','1',0)
INSERT INTO t_r_syspara (FKey,FName,FValue,FVisible) VALUES (N'PromptFor负库存',N'负库存提示','0',0)
-- The extended right "01" that month-end needs (MenuEvent_CommandClick "MonthEnd", CheckEnabledExtend); given in the
-- rights form, the super-user group has it.
INSERT INTO t_CustomFunctions (FID,FParentID,FCode,FName,FIsFunction,FIndex,FAbleUsers) VALUES (1,0,'01',N'月末结账',1,1,'')
-- The database's own account set: what restoring or attaching a copy of it reads (frmActRestore, frmActAttachDB).
INSERT INTO t_AccountInfo (FID,FCode,FName,FDBName,FDisabled,FIndex,FStartDate,FEndDate) VALUES (1,'01',N'工作帐套','EasyStockMgr',0,1,'2000-01-01','2999-12-31')
GO
