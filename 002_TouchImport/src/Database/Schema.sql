-- TouchImport back-office database: tables, the PLU procedures PLUControl calls, and the version row.
-- The SQL Server stand-in (stubs/SqlServer) loads this file to create a fresh database.

CREATE TABLE [Organisation_Location] (
    [OrganisationIdx] uniqueidentifier,
    [LocationIdx] uniqueidentifier,
    [ID_CODE] varchar(254),
    [DESCRIPTION] varchar(254),
    [Spare1] varchar(254),
    [Spare2] varchar(254),
    [Spare3] varchar(254),
    [Spare4] varchar(254),
    [Spare5] varchar(254),
    [Spare6] varchar(254),
    [Spare7] varchar(254),
    [Spare8] varchar(254),
    [Spare9] varchar(254)
)
GO
CREATE TABLE [Prog_Department] (
    [DepartmentIdx] uniqueidentifier,
    [ID_CODE] varchar(254),
    [Description] varchar(254),
    [GroupIdx] uniqueidentifier,
    [Spare1] varchar(254),
    [Spare2] varchar(254),
    [Spare3] varchar(254),
    [Spare4] varchar(254),
    [Spare5] varchar(254),
    [Spare6] varchar(254),
    [Spare7] int
)
GO
CREATE TABLE [Prog_Group] (
    [GroupIdx] uniqueidentifier,
    [ID_CODE] varchar(254),
    [Description] varchar(254),
    [Spare1] varchar(254),
    [Spare2] varchar(254),
    [Spare3] varchar(254),
    [Spare4] varchar(254),
    [Spare5] varchar(254),
    [Spare6] varchar(254),
    [Spare7] int
)
GO
CREATE TABLE [Prog_Stock] (
    [StockIdx] uniqueidentifier,
    [ID_Code] varchar(254),
    [Description] varchar(254),
    [DepartmentIdx] uniqueidentifier,
    [SupplierIdx] uniqueidentifier,
    [TaxIdx] uniqueidentifier,
    [PurchaseUnitIdx] uniqueidentifier,
    [Cost_Price] money,
    [Sell_Price] money,
    [Spare1] int,
    [Min_Level] int,
    [Max_Level] int,
    [Spare2] varchar(254),
    [Active] bit,
    [Deleted] bit,
    [Spare3] varchar(254),
    [Spare4] varchar(254),
    [Spare5] varchar(254),
    [Spare6] varchar(254),
    [Spare7] varchar(254),
    [Spare8] varchar(254),
    [Spare9] int,
    [Spare10] int
)
GO
CREATE TABLE [Prog_Stock_Sell] (
    [StockSellIdx] uniqueidentifier,
    [StockIdx] uniqueidentifier,
    [Alpha] varchar(254),
    [BARCODE] varchar(254),
    [Spare1] int,
    [Sell_Price] money,
    [SellUnitIdx] uniqueidentifier,
    [Spare2] int,
    [Spare3] int
)
GO
CREATE TABLE [Prog_Stock_Supplier] (
    [StockIdx] uniqueidentifier,
    [SupplierIdx] uniqueidentifier,
    [Last_Date] datetime,
    [Last_Price] money,
    [Last_PurchaseUnitIdx] uniqueidentifier,
    [Current_Cost] money,
    [Ref_Code] varchar(254)
)
GO
CREATE TABLE [Prog_Supplier] (
    [SupplierIdx] uniqueidentifier,
    [ID_CODE] varchar(254),
    [Description] varchar(254),
    [Address1] varchar(254),
    [Address2] varchar(254),
    [Town] varchar(254),
    [County] varchar(254),
    [Postcode] varchar(254),
    [Country] varchar(254),
    [Telephone] varchar(254),
    [Fax] varchar(254),
    [Email] varchar(254),
    [URL] varchar(254),
    [Spare1] varchar(254),
    [Spare2] varchar(254),
    [Spare3] varchar(254),
    [Spare4] varchar(254),
    [Spare5] varchar(254),
    [Spare6] int
)
GO
CREATE TABLE [Prog_Unit] (
    [UnitIdx] uniqueidentifier,
    [ID_CODE] varchar(254),
    [Description] varchar(254),
    [Spare1] varchar(254),
    [Quantity] decimal(18,4),
    [Spare2] int,
    [Spare3] int,
    [Spare4] varchar(254),
    [Spare5] varchar(254),
    [Spare6] varchar(254),
    [Spare7] varchar(254),
    [Spare8] varchar(254),
    [Spare9] int
)
GO
CREATE TABLE [Status_Current_Stock_By_Location] (
    [LocationIdx] uniqueidentifier,
    [StockIdx] uniqueidentifier,
    [CurrentStockLevel] decimal(18,4),
    [LastActivity] datetime
)
GO
CREATE TABLE [Till_ECR] (
    [TillIdx] uniqueidentifier,
    [TillName] varchar(50),
    [ECR_Type] int,
    [LocationIdx] uniqueidentifier
)
GO
CREATE TABLE [Touch_Button] (
    [TillIdx] uniqueidentifier,
    [ButtonIdx] uniqueidentifier,
    [Info] varchar(254),
    [forecolour] int,
    [backcolour] int,
    [Line1] varchar(254),
    [Line2] varchar(254),
    [Line3] varchar(254),
    [font] varchar(254),
    [Size] int,
    [Bold] bit,
    [Italic] bit,
    [Height] int,
    [Width] int,
    [visible] bit,
    [Spare1] varchar(254),
    [Password] varchar(254),
    [Nbuttonno] int,
    [Npageno] int,
    [nbuttonw] int,
    [nbuttonh] int,
    [mterminals] varchar(8000),
    [Lactive] bit,
    [Dupdated] datetime,
    [Ctheme] varchar(254),
    [ntype] int
)
GO
CREATE TABLE [Touch_Chalkboard] (
    [TillIdx] uniqueidentifier,
    [Chalkboard] varchar(8000)
)
GO
CREATE TABLE [Touch_Charges] (
    [TILLIDX] uniqueidentifier,
    [NCHARGENO] int,
    [TITLE] varchar(254),
    [COUNT] int,
    [REFLINES] int,
    [FINALREC] bit,
    [RECONENTRY] bit,
    [Signature] bit,
    [ENDOFDAY] bit,
    [COVERS] bit,
    [AUTODEL] bit,
    [COMMENT1] varchar(254),
    [COMMENT2] varchar(254),
    [COMMENT3] varchar(254),
    [BOOKING] bit,
    [HOURSDAY] bit,
    [BLOCKS] int,
    [STARTTIME] int,
    [ENDTIME] int,
    [A4RECEIPT] bit,
    [DURATION] int,
    [DEFGRID] int,
    [PROMPT1] varchar(254),
    [PROMPT2] varchar(254),
    [PROMPT3] varchar(254),
    [PROMPT4] varchar(254),
    [PROMPT5] varchar(254),
    [PROMPT6] varchar(254),
    [PROMPT7] varchar(254),
    [PROMPT8] varchar(254),
    [PROMPT9] varchar(254),
    [CUSTDATA] bit,
    [DEPOSIT] bit,
    [BOOK_RECE] int,
    [COMPREFS] int,
    [A4CONFIRM] bit,
    [LCOMPCHG] bit,
    [CPLU] varchar(254),
    [LDAILYCHG] bit,
    [CDAILYPLU] varchar(254),
    [LCOMPCUST] bit,
    [LUSESEATS] bit,
    [NMAXSEATS] int,
    [LDRYCLEAN] bit,
    [LWAVESOFT] bit
)
GO
CREATE TABLE [Touch_ChargeSheetButtons] (
    [TillIdx] uniqueidentifier,
    [ButtonIdx] uniqueidentifier,
    [Cuniqueid] varchar(254),
    [Caction] varchar(254),
    [forecolour] int,
    [backcolour] int,
    [Ccaption] varchar(254),
    [Cfont] varchar(254),
    [Nfontsize] int,
    [LBold] bit,
    [LItalic] bit,
    [Lvisible] bit,
    [Spare1] varchar(254),
    [Cpassword] varchar(254),
    [Nbuttonno] int,
    [Dupdated] datetime,
    [Nwidth] int,
    [Ctheme] varchar(254)
)
GO
CREATE TABLE [Touch_ChargeSheetTitles] (
    [TILLIDX] uniqueidentifier,
    [NCHARGE] int,
    [NSHEET] int,
    [CTITLE] varchar(254),
    [IDURATION] int,
    [CTSUFFIX] varchar(254),
    [CUNIQUEID] varchar(254)
)
GO
CREATE TABLE [Touch_ChargeWavesoft] (
    [TILLIDX] uniqueidentifier,
    [NCHARGENO] int,
    [CUNIQUEID] varchar(254),
    [NFROM] int,
    [NTO] int,
    [NREMOTE] int
)
GO
CREATE TABLE [Touch_CommName] (
    [Comm_Name] varchar(254),
    [EXP_Code] varchar(254)
)
GO
CREATE TABLE [Touch_CommRate] (
    [LineNumber] int,
    [From_Amt] decimal(18,4),
    [To_Amt] decimal(18,4),
    [Rate] decimal(18,4)
)
GO
CREATE TABLE [Touch_Condiment] (
    [CondimentIdx] uniqueidentifier,
    [CondimentNumber] bigint,
    [Title] varchar(254),
    [Option1] varchar(254),
    [Option2] varchar(254),
    [Option3] varchar(254),
    [Option4] varchar(254),
    [Option5] varchar(254),
    [Option6] varchar(254),
    [Option7] varchar(254),
    [Option8] varchar(254),
    [Option9] varchar(254),
    [Option10] varchar(254),
    [Option11] varchar(254),
    [Option12] varchar(254),
    [Option13] varchar(254),
    [Option14] varchar(254),
    [Option15] varchar(254),
    [Option16] varchar(254),
    [compulsory] bit
)
GO
CREATE TABLE [Touch_CustDisp] (
    [LineNumber] int,
    [Message] varchar(254)
)
GO
CREATE TABLE [Touch_Customer] (
    [cuniqueid] varchar(10),
    [ID] varchar(20),
    [Name] varchar(30),
    [Addr1] varchar(30),
    [Addr2] varchar(30),
    [Town] varchar(30),
    [County] varchar(30),
    [Postcode] varchar(12),
    [Telephone] varchar(20),
    [FirstDate] date,
    [ExpiryDate] date,
    [lastsale] date,
    [salesvalue] decimal(12,2),
    [salescount] bigint,
    [stop] bit,
    [followon] varchar(20),
    [comments] varchar(8000),
    [loypoints] decimal(6,0),
    [pointstod] decimal(6,0),
    [redeemtod] decimal(6,0),
    [redeemval] decimal(12,2),
    [fax] varchar(20),
    [email] varchar(56),
    [sunpts] decimal(6,0),
    [suntod] decimal(6,0),
    [monpts] decimal(6,0),
    [montod] decimal(6,0),
    [tuepts] decimal(6,0),
    [tuetod] decimal(6,0),
    [wedpts] decimal(6,0),
    [wedtod] decimal(6,0),
    [thrpts] decimal(6,0),
    [thrtod] decimal(6,0),
    [fripts] decimal(6,0),
    [fritod] decimal(6,0),
    [satpts] decimal(6,0),
    [sattod] decimal(6,0),
    [photo] varchar(64),
    [weekmax] decimal(6,0),
    [poffset] decimal(1,0),
    [card_info] varchar(56),
    [ndiscount] decimal(6,2),
    [Tel2] varchar(20),
    [lmailflag] bit,
    [dhisbday] date,
    [dherbday] date,
    [dwedding] date,
    [CustomerGroupCuniqueid] char(10),
    [lexported] bit,
    [lnewcust] bit,
    [laccount] bit,
    [dsignedin] datetime,
    [luncexport] bit,
    [cmobile] varchar(20),
    [ccensus] varchar(4),
    [caddr3] varchar(30),
    [ccountry] varchar(30),
    [cstatepc] varchar(5),
    [ctitle] varchar(15),
    [cfname] varchar(20),
    [cmname] varchar(20),
    [clname] varchar(20),
    [cknownas] varchar(30),
    [csalutaio] varchar(10),
    [nhisage] decimal(3,0),
    [nherage] decimal(3,0),
    [cpartner] varchar(30),
    [cpnumber] varchar(15),
    [cinterests] varchar(40),
    [ccontactby] varchar(15),
    [cudf1] varchar(20),
    [cduf2] varchar(20),
    [cduf3] varchar(20),
    [cudfms1] varchar(40),
    [cphonecty] varchar(6),
    [cphonearea] varchar(8),
    [cphonecty2] varchar(6),
    [cphonearea2] varchar(8),
    [cfaxcty] varchar(6),
    [cfaxarea] varchar(8),
    [cmobcty] varchar(6),
    [cmobarea] varchar(8),
    [cgender] varchar(1),
    [cfinger] varchar(10),
    [dhisref] date,
    [dherref] date,
    [dlastedit] datetime,
    [lexmpt] bit,
    [cudf4] varchar(20),
    [cudfms2] varchar(40),
    [nmoneyheld] decimal(12,2),
    [chisbdayd] varchar(2),
    [chisbdaym] varchar(2),
    [chisbdayy] varchar(4),
    [cherbdayd] varchar(2),
    [cherbdaym] varchar(2),
    [cherbdayy] varchar(4),
    [ltextmsg] bit,
    [nagerange] decimal(1,0),
    [ngender] decimal(1,0),
    [lemailmsg] bit,
    [caddressid] varchar(10),
    [ncreditlmt] decimal(12,2),
    [ccompany] varchar(30),
    [linscomp] bit,
    [lnodelnote] bit,
    [npaycount] decimal(18,0),
    [npayvalue] decimal(12,3),
    [dlastpay] date,
    [noverride] decimal(3,0),
    [npaycred] decimal(2,0),
    [nminpay] decimal(10,2),
    [lvoucher] bit,
    [lemailstmt] bit,
    [cdelpluid] varchar(15),
    [nstatus] decimal(1,0),
    [ndailychge] decimal(12,2),
    [cweddayd] varchar(2),
    [cweddaym] varchar(2),
    [cweddayy] varchar(4)
)
GO
CREATE TABLE [Touch_Customer_Address] (
    [CUSTOMERCUNIQUEID] varchar(254),
    [CUNIQUEID] varchar(254),
    [CADDRESS1] varchar(254),
    [CADDRESS2] varchar(254),
    [CADDRESS3] varchar(254),
    [CTOWN] varchar(254),
    [CCOUNTY] varchar(254),
    [CCOUNTRY] varchar(254),
    [CPOSTCODE] varchar(254),
    [CMOBILE] varchar(254),
    [CTEL] varchar(254),
    [CTEL2] varchar(254),
    [CFAX] varchar(254),
    [TEL] varchar(254),
    [TEL2] varchar(254),
    [FAX] varchar(254),
    [EMAIL] varchar(254),
    [CPHONEAREA] varchar(254),
    [CMOBAREA] varchar(254),
    [CPHONEARE2] varchar(254),
    [CFAXAREA] varchar(254),
    [CPHONECTY] varchar(254),
    [CPHONECTY2] varchar(254),
    [CMOBCTY] varchar(254),
    [CFAXCTY] varchar(254)
)
GO
CREATE TABLE [Touch_Customer_Card] (
    [CUNIQUEID] varchar(10),
    [CUSTOMERCUNIQUEID] varchar(20),
    [CNUMBER] nvarchar(30),
    [CNAME] nvarchar(30),
    [CPHOTO] nvarchar(30)
)
GO
CREATE TABLE [Touch_Customer_Group] (
    [CUNIQUEID] varchar(10),
    [CGROUPID] varchar(254),
    [CDESC] varchar(254),
    [LACCOUNT] bit,
    [NCREDITLMT] decimal(12,2),
    [NDISCOUNT] decimal(5,2),
    [NPAYCRED] int,
    [NMINPAY] decimal(10,2),
    [NOFFSET] int,
    [NOVERRIDE] int,
    [NPLIST] varchar(8000),
    [NCPLIST] varchar(8000),
    [DTLASTEDIT] datetime,
    [LCLUB] bit,
    [LAUTODISC] bit
)
GO
CREATE TABLE [Touch_Department] (
    [DepartmentIdx] uniqueidentifier,
    [ID] varchar(254),
    [Lalo] decimal(18,4),
    [Halo] decimal(18,4),
    [MaxDisc] decimal(18,4),
    [Exp_Code] varchar(254),
    [Isagedept] int,
    [Imainstay] int,
    [Lwavesoft] bit,
    [Nwsbcolour] bigint,
    [Nwsfcolour] bigint,
    [Nsequence] int,
    [Lwscosol] bit,
    [Ctheme] varchar(254),
    [Nthbcolour] bigint,
    [Nthfcolour] bigint,
    [Nlabwaredp] smallint,
    [Nloyalty] int,
    [Ldefault] bit,
    [CUNIQUEID] varchar(254)
)
GO
CREATE TABLE [Touch_DepartmentButtons] (
    [TillIdx] uniqueidentifier,
    [ButtonIdx] uniqueidentifier,
    [Cuniqueid] varchar(254),
    [Caction] varchar(254),
    [forecolour] int,
    [backcolour] int,
    [Ccaption] varchar(254),
    [Cfont] varchar(254),
    [Nfontsize] int,
    [LBold] bit,
    [LItalic] bit,
    [Lvisible] bit,
    [Spare1] varchar(254),
    [Cpassword] varchar(254),
    [Nbuttonno] int,
    [Dupdated] datetime,
    [Nwidth] int,
    [Ctheme] varchar(254)
)
GO
CREATE TABLE [Touch_Enquiry_Display] (
    [LineNumber] int,
    [Display] bit
)
GO
CREATE TABLE [Touch_Exchange] (
    [Currency] varchar(254),
    [Rate] decimal(18,4),
    [MiNDenom] decimal(18,4),
    [AllowChg] bit
)
GO
CREATE TABLE [Touch_Group] (
    [GroupIdx] uniqueidentifier,
    [ID] varchar(254),
    [Exp_Code] varchar(254),
    [Lnosostk] bit,
    [Lnorefund] bit,
    [Ldefault] bit,
    [Cuniqueid] varchar(254),
    [Dtlastedit] datetime
)
GO
CREATE TABLE [Touch_Hotcode] (
    [Hotcode] varchar(254),
    [Action] varchar(254)
)
GO
CREATE TABLE [Touch_Location] (
    [LocationIdx] uniqueidentifier,
    [CUNIQUEID] varchar(254),
    [CTYPE] varchar(254),
    [CBRANCHID] varchar(254),
    [CCODE] varchar(254),
    [CDESC] varchar(254),
    [LDEFAULT] bit,
    [NBRANCH] int
)
GO
CREATE TABLE [Touch_LoyaltyPointProfiles] (
    [CUNIQUEID] varchar(254),
    [CNAME] varchar(254),
    [LMONDAY] bit,
    [LTUESDAY] bit,
    [LWEDNESDAY] bit,
    [LTHURSDAY] bit,
    [LFRIDAY] bit,
    [LSATURDAY] bit,
    [LSUNDAY] bit,
    [CMostime] varchar(254),
    [CMoendtime] varchar(254),
    [CTustime] varchar(254),
    [CTuendtime] varchar(254),
    [CWestime] varchar(254),
    [CWeendtime] varchar(254),
    [CThstime] varchar(254),
    [Cthendtime] varchar(254),
    [CFrstime] varchar(254),
    [CFrendtime] varchar(254),
    [CSastime] varchar(254),
    [CSaendtime] varchar(254),
    [CSustime] varchar(254),
    [CSuendtime] varchar(254),
    [MGROUPS] varchar(8000),
    [NMULTIPLY] int,
    [LONSTOP] bit,
    [NPRIORITY] int,
    [NMINSALET] decimal(18,4),
    [MGRPDEPT] varchar(8000)
)
GO
CREATE TABLE [Touch_Menu] (
    [MenuNumber] int,
    [Title] varchar(254),
    [MenuOption1] varchar(254),
    [MenuDes1] varchar(254),
    [MenuOption2] varchar(254),
    [MenuDes2] varchar(254),
    [MenuOption3] varchar(254),
    [MenuDes3] varchar(254),
    [MenuOption4] varchar(254),
    [MenuDes4] varchar(254),
    [MenuOption5] varchar(254),
    [MenuDes5] varchar(254),
    [MenuOption6] varchar(254),
    [MenuDes6] varchar(254),
    [MenuOption7] varchar(254),
    [MenuDes7] varchar(254),
    [MenuOption8] varchar(254),
    [MenuDes8] varchar(254),
    [MenuOption9] varchar(254),
    [MenuDes9] varchar(254),
    [MenuOption10] varchar(254),
    [MenuDes10] varchar(254),
    [MenuOption11] varchar(254),
    [MenuDes11] varchar(254),
    [MenuOption12] varchar(254),
    [MenuDes12] varchar(254),
    [MenuOption13] varchar(254),
    [MenuDes13] varchar(254),
    [MenuOption14] varchar(254),
    [MenuDes14] varchar(254),
    [MenuOption15] varchar(254),
    [MenuDes15] varchar(254),
    [MenuOption16] varchar(254),
    [MenuDes16] varchar(254)
)
GO
CREATE TABLE [Touch_MixMatch] (
    [TillIdx] uniqueidentifier,
    [MixMatchIdx] uniqueidentifier,
    [cuniqueid] varchar(254),
    [ntype] int,
    [cdesc] varchar(254),
    [nfixedam] decimal(18,4),
    [namoff] decimal(18,4),
    [namdisc] smallint,
    [lfree] bit,
    [nunique] tinyint,
    [dstartdate] date,
    [denddate] date,
    [cstarttime] time,
    [cendtime] time,
    [lonstop] bit,
    [mgroup1] varchar(8000),
    [mgroup2] varchar(8000),
    [mgroup3] varchar(8000),
    [mgroup4] varchar(8000),
    [mgroup5] varchar(8000),
    [nqty1] int,
    [nqty2] int,
    [nqty3] int,
    [nqty4] int,
    [nqty5] int,
    [lunique1] bit,
    [lunique2] bit,
    [lunique3] bit,
    [lunique4] bit,
    [lunique5] bit,
    [lmonday] bit,
    [ltuesday] bit,
    [lwednesday] bit,
    [lthursday] bit,
    [lfriday] bit,
    [lsaturday] bit,
    [lsunday] bit,
    [npriority] smallint
)
GO
CREATE TABLE [Touch_OpenPrice] (
    [OpenPriceIdx] uniqueidentifier,
    [Cuniqueid] varchar(254),
    [Prefix] varchar(254),
    [pri_len] int
)
GO
CREATE TABLE [Touch_Operator] (
    [TillIdx] uniqueidentifier,
    [OperatorIdx] uniqueidentifier,
    [id] varchar(254),
    [Password] varchar(254),
    [Hotcode] varchar(254),
    [Active] bit,
    [report] bit,
    [backoffice] bit,
    [training] bit,
    [signon] varchar(254),
    [cash_drw] tinyint,
    [lschanges] bit,
    [msmallowed] varchar(8000),
    [ndefscreen] smallint,
    [mterminals] varchar(8000),
    [ctitle] varchar(254),
    [cqual] varchar(254),
    [luncexport] bit,
    [nsaleitems] int,
    [nsaletotal] decimal(18,4),
    [nterminal] int,
    [cwsempid] varchar(254),
    [cwsgrpid] varchar(254),
    [mpicture] varchar(8000),
    [lcashier] bit,
    [ltrainee] bit,
    [ldisable] bit,
    [cgroup] varchar(254),
    [cfollowon] varchar(254),
    [nsaleslines] int,
    [lwavesoft] bit
)
GO
CREATE TABLE [Touch_PostSale] (
    [CommentIdx] uniqueidentifier,
    [Comment] varchar(254)
)
GO
CREATE TABLE [Touch_PriceLevels] (
    [StockSellIdx] uniqueidentifier,
    [CuniqueId] nvarchar(10),
    [nPriceLvl] int,
    [nPrice] money,
    [SellUnitIdx] uniqueidentifier
)
GO
CREATE TABLE [Touch_Question] (
    [QuestionIdx] uniqueidentifier,
    [QuestionNumber] bigint,
    [Title] varchar(254),
    [Question] varchar(254),
    [Freetextentry] tinyint,
    [QuestionType] tinyint,
    [min] smallint,
    [max] smallint,
    [Lunique] bit,
    [Ldonotprnt] bit,
    [Lsurvey] bit,
    [Cuniqueid] varchar(254),
    [nminage] smallint
)
GO
CREATE TABLE [Touch_QuestionChoice] (
    [CUNIQUEID] varchar(254),
    [CQUESTID] varchar(254),
    [CCHOICE] varchar(254)
)
GO
CREATE TABLE [Touch_Reason] (
    [LineNumber] int,
    [Title] varchar(254),
    [Reason1] varchar(254),
    [Reason2] varchar(254),
    [Reason3] varchar(254),
    [Reason4] varchar(254),
    [Reason5] varchar(254),
    [Reason6] varchar(254),
    [Reason7] varchar(254),
    [Reason8] varchar(254),
    [Reason9] varchar(254),
    [Reason10] varchar(254),
    [Reason11] varchar(254),
    [Reason12] varchar(254),
    [Reason13] varchar(254),
    [Reason14] varchar(254),
    [Reason15] varchar(254),
    [Reason16] varchar(254),
    [Reason17] varchar(254),
    [Reason18] varchar(254),
    [Reason19] varchar(254),
    [Reason20] varchar(254),
    [Reason21] varchar(254),
    [Reason22] varchar(254),
    [Reason23] varchar(254),
    [Reason24] varchar(254)
)
GO
CREATE TABLE [Touch_Receipt] (
    [TillIdx] uniqueidentifier,
    [LineNumber] int,
    [ReceiptText] varchar(254),
    [LineSize] bit,
    [NSize] int
)
GO
CREATE TABLE [Touch_ScreenTitles] (
    [TillIdx] uniqueidentifier,
    [pageno] int,
    [Title] varchar(254),
    [Nnobuttons] int,
    [Lactive] bit
)
GO
CREATE TABLE [Touch_Sell] (
    [StockSellIdx] uniqueidentifier,
    [PLU_Number] int,
    [qty2] decimal(18,4),
    [price2] decimal(18,4),
    [qty3] decimal(18,4),
    [price3] decimal(18,4),
    [qty4] decimal(18,4),
    [price4] decimal(18,4),
    [qty5] decimal(18,4),
    [price5] decimal(18,4),
    [qty6] decimal(18,4),
    [price6] decimal(18,4),
    [stock] decimal(18,4),
    [caseqty] bigint,
    [min] bigint,
    [max] bigint,
    [Stop] tinyint,
    [mixmatch] int,
    [pshift1] uniqueidentifier,
    [pshift2] uniqueidentifier,
    [pshift3] uniqueidentifier,
    [pshift4] uniqueidentifier,
    [pshift5] uniqueidentifier,
    [pshift6] uniqueidentifier,
    [followon] varchar(254),
    [bonus] bigint,
    [kitchen] int,
    [opalert] tinyint,
    [prnalert] tinyint,
    [comment1] varchar(254),
    [comment2] varchar(254),
    [comment3] varchar(254),
    [location] varchar(254),
    [condiment1] uniqueidentifier,
    [condiment2] uniqueidentifier,
    [condiment3] uniqueidentifier,
    [unitidx2] uniqueidentifier,
    [unitidx3] uniqueidentifier,
    [unitidx4] uniqueidentifier,
    [unitidx5] uniqueidentifier,
    [unitidx6] uniqueidentifier,
    [lastsold] date,
    [lastrece] date,
    [lastorder] date,
    [serialmin] smallint,
    [serialmax] smallint,
    [opcomment] varchar(254),
    [question1] uniqueidentifier,
    [question2] uniqueidentifier,
    [question3] uniqueidentifier,
    [comprece] bit,
    [opening] decimal(18,4),
    [stockin] decimal(18,4),
    [stockout] decimal(18,4),
    [avgcost] decimal(18,4),
    [lasttake] date,
    [maxdisc] decimal(18,4),
    [loypoints] bigint,
    [compstock] bit,
    [postsale] bit,
    [takeout] bit,
    [nonstock] bit,
    [custpts] int,
    [photo] varchar(254),
    [remtext1] varchar(254),
    [remtext2] varchar(254),
    [loyex] bit,
    [redonrem] bit,
    [shelf_lab] bit,
    [prod_lab] bit,
    [sales_qty] decimal(18,4),
    [casecost] decimal(18,4),
    [saleslabel] varchar(254),
    [labelprn] varchar(254),
    [cwmgroup] varchar(254),
    [cwmplu] varchar(254),
    [nuovqty] decimal(18,4),
    [cuovlabel] uniqueidentifier,
    [nweight] decimal(18,4),
    [lweighable] bit,
    [cgroupid] varchar(254),
    [cuniqueid] varchar(254),
    [nonorder] bigint,
    [lghost] bit,
    [nghostsell] decimal(18,4),
    [nghostmsel] decimal(18,4),
    [cmasterplu] varchar(254),
    [lmodifier] bit,
    [cdefloc] varchar(254),
    [letopup] bit,
    [lrecipe] bit,
    [lonfly] bit,
    [luncexport] bit,
    [ltracking] bit,
    [ndcstubs] bit,
    [lrepair] bit,
    [nrepmargin] decimal(18,4),
    [ldcmeasure] bit,
    [nwsfcolour] bigint,
    [nwsbcolour] bigint,
    [lwsexclude] bit,
    [lsageexcl] bit,
    [nwsseq] int,
    [lusepict] bit,
    [lnontax] bit,
    [ltrainee] bit,
    [lnoreturn] bit,
    [lwsconsol] bit,
    [lascondi] bit,
    [lusedmm] bit,
    [ctheme] varchar(254),
    [nrcpremote] tinyint,
    [mrcpinst] varchar(8000),
    [lrcpdispla] bit,
    [lrcpdtrain] bit,
    [nthfcolour] bigint,
    [lvoucher] bit,
    [lvchaccnt] bit,
    [lvchticket] bit,
    [lvchserial] bit,
    [lfreqplu] bit,
    [ifrequency] int,
    [ldelivery] bit,
    [ilabwareid] int,
    [lpackage] bit,
    [nthbcolour] bigint,
    [linsurance] bit,
    [nonorderu] decimal(18,4),
    [leodprint] bit,
    [lwghtbcode] bit
)
GO
CREATE TABLE [Touch_SellAlt] (
    [StockSellId] uniqueidentifier,
    [ALTSKU] varchar(254),
    [PRILEV] int,
    [CUNIQUEID] varchar(254)
)
GO
CREATE TABLE [Touch_Shift] (
    [ShiftIdx] uniqueidentifier,
    [ShiftNumber] bigint,
    [Title] varchar(254),
    [plevel] smallint,
    [startdate] date,
    [enddate] date,
    [starttime] time,
    [endtime] time,
    [sunday] bit,
    [monday] bit,
    [tuesday] bit,
    [wednesday] bit,
    [thursday] bit,
    [friday] bit,
    [saturday] bit,
    [Lonstop] bit,
    [Cuniqueid] varchar(254),
    [mplu] varchar(8000)
)
GO
CREATE TABLE [Touch_Supplier] (
    [SupplierIdx] uniqueidentifier,
    [ID] varchar(254),
    [Contact] varchar(254),
    [Cmailbox] varchar(254),
    [Comment] varchar(254),
    [Ldefault] bit,
    [CUNIQUEID] varchar(254)
)
GO
CREATE TABLE [Touch_Tender] (
    [LineNumber] int,
    [Tender] varchar(254),
    [Lowamount] decimal(18,4),
    [Highamount] decimal(18,4),
    [Change] decimal(18,4),
    [Manager] decimal(18,4),
    [Compulsory] decimal(18,4),
    [Drawer] bit,
    [Refunds] bit,
    [Active] bit,
    [NDeclare] int,
    [Total_Type] int,
    [Comp_Rece] int,
    [CBankacc] varchar(254),
    [Calttext] varchar(254),
    [LMoneyHeld] bit,
    [MTerminals] varchar(8000),
    [LCompCust] varchar(254),
    [LCashDrwLt] bit,
    [NCashdrwlt] decimal(18,4),
    [LIssueCred] bit,
    [MCashdrwtx] varchar(8000),
    [LWavesoft] bit,
    [Nwsid] int,
    [Laccount] bit,
    [Limovo] bit DEFAULT 0,
    [lrespro] bit DEFAULT 0,
    [Lyoyo] bit DEFAULT 0,
    [Nfcolour] int DEFAULT 0,
    [Nbcolour] int DEFAULT 0,
    [Lsplitbill] bit DEFAULT 0
)
GO
CREATE TABLE [Touch_Texts] (
    [TillIdx] uniqueidentifier,
    [TextType] int,
    [SubItemNumber] int,
    [ECR_Alpha] varchar(254)
)
GO
CREATE TABLE [Touch_Unit] (
    [UnitIdx] uniqueidentifier,
    [ID] varchar(254),
    [prefix] varchar(254),
    [rate] tinyint,
    [Cuniqueid] varchar(254),
    [Ldfltsell] bit
)
GO
CREATE TABLE [Transaction_Movement] (
    [HistoryDate] datetime,
    [Transaction_Record_Type] int,
    [MovementIdx] uniqueidentifier,
    [Movement_Type] int,
    [Description] varchar(254),
    [Source_LocationIdx] uniqueidentifier,
    [Destination_LocationIdx] uniqueidentifier,
    [SupplierIdx] uniqueidentifier,
    [CreatedDate] datetime,
    [Created_UserIdx] uniqueidentifier,
    [ActivityDate] datetime,
    [Activity_UserIdx] uniqueidentifier,
    [HeaderStatus] int,
    [Reference_Code] varchar(254),
    [StockIdx] uniqueidentifier,
    [PQtyBase] decimal(18,4),
    [SQtyBase] decimal(18,4),
    [PQtyThis] decimal(18,4),
    [SQtyThis] decimal(18,4),
    [PQtyTotal] decimal(18,4),
    [SQtyTotal] decimal(18,4),
    [OldCostPrice] money,
    [OldSupplierCostPrice] money,
    [NewCostPrice] money,
    [Quantity] decimal(18,4),
    [Value] money,
    [Comment] varchar(254),
    [UnitIdx] uniqueidentifier,
    [TaxIdx] uniqueidentifier
)
GO
CREATE TABLE [DB_Version] (
    [Version] varchar(20)
)
GO
INSERT INTO [DB_Version] ([Version]) VALUES ('2.0.3.1')
GO
CREATE PROCEDURE sp_TOUCHPluFirst @MinPlu bigint AS
BEGIN
    IF NOT EXISTS (SELECT * FROM TOUCH_Sell WHERE PLU_Number = @MinPlu)
    BEGIN
        SELECT @MinPlu AS PLU_Number
    END
    ELSE
    BEGIN
        SELECT MIN(s.PLU_Number) + 1 AS PLU_Number FROM TOUCH_Sell s WHERE s.PLU_Number >= @MinPlu
            AND NOT EXISTS (SELECT * FROM TOUCH_Sell t WHERE t.PLU_Number = s.PLU_Number + 1)
    END
END
GO
CREATE PROCEDURE spGetLastTOUCHPlu AS
BEGIN
    SELECT MAX(PLU_Number) AS PLU_Number FROM TOUCH_Sell
END
GO
CREATE PROCEDURE spGetLastML790Plu AS
BEGIN
    SELECT MAX(PLU_Number) AS PLU_Number FROM TOUCH_Sell
END
GO
GO
CREATE TABLE [Touch_Tax] (
    [TaxIdx] uniqueidentifier,
    [Number] smallint,
    [Description] varchar(254),
    [Rate] decimal(18,4),
    [Cuniqueid] varchar(254)
)
GO
CREATE TABLE [Touch_VATShift] (
    [VATShiftIdx] uniqueidentifier,
    [Number] smallint,
    [Title] varchar(254),
    [Nfromvat] smallint,
    [Ntovat] smallint,
    [Cuniqueid] varchar(254)
)
GO
