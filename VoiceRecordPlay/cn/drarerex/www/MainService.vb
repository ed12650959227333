Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MainServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' One completion delegate per web operation, named after the operation plus
        ''' "OperationCompleted". A SendOrPostCallback given to SoapHttpClientProtocol.InvokeAsync
        ''' is posted through the SynchronizationContext that was current when the call began. A
        ''' call started on the WPF dispatcher thread therefore completes on that thread. A call
        ''' started from a thread-pool thread completes on a pool thread, and its handler must
        ''' marshal to the dispatcher before touching controls.
        ''' </summary>
        Private TaxiCallRecordQueryByPhoneOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' These are instance fields, so each MainService instance keeps its own set. A client
        ''' created in one window has delegates and events separate from a client created in
        ''' another.
        ''' </summary>
        Private TaxiDriverAckRecordQueryByVnoOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Each field in this run has the delegate type SendOrPostCallback, which takes one Object
        ''' argument and returns nothing. Anything handed to such a callback therefore arrives typed
        ''' as Object and has to be cast to its real type before use. A field that has not been
        ''' assigned holds Nothing, which is the default for any reference-type field in Visual
        ''' Basic.
        ''' </summary>
        Private TaxiCallUserinfoQueryByPhoneOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Register and Update for the same user record are separate operations with separate
        ''' fields. If a form registers a user and then updates that record, the two completions
        ''' come back independently and can finish in either order. Code that needs the update to
        ''' follow a successful register should start the update from the register completion
        ''' handler.
        ''' </summary>
        Private TaxiCallUserinfoRegisterOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiCallUserinfoUpdateOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Every field here spells out System.Threading.SendOrPostCallback in full. The Imports
        ''' list at the top of this file does not include System.Threading, so a new field written
        ''' with only the short type name would depend on an import that this file does not declare.
        ''' </summary>
        Private SearchVehicleListByRoadRectOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The four batch import fields that start here are independent of one another: a daily
        ''' report sample, then year, month and entire reports. Nothing in these declarations makes
        ''' one import wait for another. A caller that must import in a fixed order has to chain the
        ''' calls itself, starting each one from the completion of the one before.
        ''' </summary>
        Private BatchZenriRenDailyReportSampleImportOperationCompleted As System.Threading.SendOrPostCallback
        Private BatchZenriRenYearReportImportOperationCompleted As System.Threading.SendOrPostCallback
        Private BatchZenriRenMonthReportImportOperationCompleted As System.Threading.SendOrPostCallback
        Private BatchZenriRenEntireReportImportOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Get, Delete, Update and Add for taxi call records each keep a callback of their own. If
        ''' a form deletes a record and then refreshes its list through GetTaxiCallRecordByCsnDate,
        ''' it gets two separate completions that may arrive in either order. Starting the refresh
        ''' from the delete completion is what makes the refresh follow the delete.
        ''' </summary>
        Private GetTaxiCallRecordByCsnDateOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteTaxiCallRecordBySnOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateTaxiCallRecordBySnOperationCompleted As System.Threading.SendOrPostCallback
        Private AddTaxiCallRecordOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The four GetTaxiVoiceCallRecordByDate fields differ only in what follows ByDate: Vno,
        ''' Tid, CallPhone, or nothing. The name with no suffix is an operation of its own and not a
        ''' shared fallback for the other three, so it has its own field and its own event.
        ''' </summary>
        Private GetTaxiVoiceCallRecordByDateVnoOperationCompleted As System.Threading.SendOrPostCallback
        Private GetTaxiVoiceCallRecordByDateTidOperationCompleted As System.Threading.SendOrPostCallback
        Private GetTaxiVoiceCallRecordByDateCallPhoneOperationCompleted As System.Threading.SendOrPostCallback
        Private GetTaxiVoiceCallRecordByDateOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The TaxiCompanyInfo fields cover SearchList, Query, Delete, Update and Add. SearchList
        ''' and Query are distinct operations, so a subscriber to one sees none of the other's
        ''' completions.
        ''' </summary>
        Private TaxiCompanyInfoSearchListOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiCompanyInfoQueryOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiCompanyInfoDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiCompanyInfoUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiCompanyInfoAddOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' GetZenriRenDailyReport and BatchZenriRenDailyReportSampleImport above share part of a
        ''' name, but nothing in this class links them. Each keeps its own callback and reports on
        ''' its own event.
        ''' </summary>
        Private GetZenriRenDailyReportOperationCompleted As System.Threading.SendOrPostCallback
        Private GetGaoDeTipsinfoOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleListInZonesOperationCompleted As System.Threading.SendOrPostCallback
        Private GetCurrentUrlOperationCompleted As System.Threading.SendOrPostCallback
        Private GetRoadTransReportOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' RoadOrders, TangCiInfo and TransOrders fields are interleaved here rather than grouped
        ''' by record type. For example, RoadOrdersModify and RoadOrdersDelete sit several lines
        ''' below RoadOrdersSave and RoadOrdersQuery. To find every callback of one family, search
        ''' by the name prefix instead of reading a single block.
        ''' </summary>
        Private RoadOrdersSaveOperationCompleted As System.Threading.SendOrPostCallback
        Private RoadOrdersQueryOperationCompleted As System.Threading.SendOrPostCallback
        Private TangCiInfoQueryOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' TransOrdersEnd, TransOrdersCancel and TransOrdersToOther are three separate operations.
        ''' A screen that offers all three actions has to subscribe to all three completion events
        ''' to learn the outcome of whichever action the user picked.
        ''' </summary>
        Private TransOrdersEndOperationCompleted As System.Threading.SendOrPostCallback
        Private TransOrdersCancelOperationCompleted As System.Threading.SendOrPostCallback
        Private TransOrdersToOtherOperationCompleted As System.Threading.SendOrPostCallback
        Private TangCiInfoDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private TangCiInfoAddOperationCompleted As System.Threading.SendOrPostCallback
        Private RoadOrdersModifyOperationCompleted As System.Threading.SendOrPostCallback
        Private RoadOrdersDeleteOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Three driver work-log operations appear in this class under different names.
        ''' GetDriversWorkLogByTidList and GetDriversWorkLogByDriver are here, and
        ''' GetDriverWorkLogList comes further down, spelled Driver rather than Drivers. Each has
        ''' its own field, so a handler written for one of them never sees completions of the
        ''' others.
        ''' </summary>
        Private GetDriversWorkLogByTidListOperationCompleted As System.Threading.SendOrPostCallback
        Private GetDriversWorkLogByDriverOperationCompleted As System.Threading.SendOrPostCallback
        Private TransOrdersQueryByRoadOrdersnOperationCompleted As System.Threading.SendOrPostCallback
        Private TransOrdersQueryByDateOperationCompleted As System.Threading.SendOrPostCallback
        Private TransOrdersQueryByDateRoadOperationCompleted As System.Threading.SendOrPostCallback
        Private TransOrdersVehicleStateOperationCompleted As System.Threading.SendOrPostCallback
        Private HistoryRoadinfoByRoadNameOperationCompleted As System.Threading.SendOrPostCallback
        Private HistoryRoadinfoByDepDestOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' HistoryRoadinfoListNoData is a separate operation from HistoryRoadinfoBySn. A list
        ''' loaded through the first and a single record loaded through the second therefore report
        ''' on different events, and a view that shows both needs a handler on each.
        ''' </summary>
        Private HistoryRoadinfoListNoDataOperationCompleted As System.Threading.SendOrPostCallback
        Private HistoryRoadinfoBySnOperationCompleted As System.Threading.SendOrPostCallback
        Private HistoryRoadinfoDeleteBySnOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The two QueryAdvise fields end in ByDepDes and ForZenriRen. HistoryRoadinfoByDepDes ends
        ''' in DepDes, while HistoryRoadinfoByDepDest above ends in DepDest. These are different
        ''' identifiers, so a search for one spelling does not find the other.
        ''' </summary>
        Private HistoryRoadinfoQueryAdviseByDepDesOperationCompleted As System.Threading.SendOrPostCallback
        Private HistoryRoadinfoQueryAdviseForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        Private HistoryRoadinfoUpdateIsBestOperationCompleted As System.Threading.SendOrPostCallback
        Private ZipCodeQueryOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' UserAdviseAdd and the two UserAdviseQuery operations complete separately. Nothing in
        ''' these declarations connects an add completion to a new query. If a list shown through
        ''' UserAdviseQueryByUsername should include a newly added entry, the add completion handler
        ''' has to start that query itself.
        ''' </summary>
        Private UserAdviseAddOperationCompleted As System.Threading.SendOrPostCallback
        Private UserAdviseQueryByUsernameOperationCompleted As System.Threading.SendOrPostCallback
        Private UserAdviseQueryByDateOperationCompleted As System.Threading.SendOrPostCallback
        Private GetPlanetDataExport2ExcelOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' UpdateDriver, DeleteDriverVehicle, DeleteDriver and AddDriver are separate operations.
        ''' DeleteDriverVehicle and DeleteDriver differ only by the word Vehicle, and their events
        ''' differ the same way. A handler attached to the wrong one of that pair simply never runs
        ''' for the other, and no error is reported.
        ''' </summary>
        Private UpdateDriverOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteDriverVehicleOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteDriverOperationCompleted As System.Threading.SendOrPostCallback
        Private AddDriverOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' AddDriverWithVehicleForZenriRen is a separate operation from AddDriver, with its own
        ''' field and event. In the same way, the two UpdateDriverVehicleLinkFrom fields below
        ''' differ only by the trailing Reginfo.
        ''' </summary>
        Private AddDriverWithVehicleForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateDriverVehicleLinkFromVehicleOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateDriverVehicleLinkFromVehicleReginfoOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The vehicle lookup fields here differ in small ways: GetVehicleInfoByVnoLike,
        ''' GetVehicleRegInfoByVnoLike, its ForZenriRen variant, and GetVehicleRegInfoByVno without
        ''' Like. Each one pairs with an event of the same stem. Picking the right event means
        ''' matching the whole name, not just its start.
        ''' </summary>
        Private GetVehicleInfoByVnoLikeOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleRegInfoByVnoLikeOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleRegInfoByVnoLikeForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleRegInfoByVnoOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleRegInfoListByCentersnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAllVehicleRegInfoNoZipPublicOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Vehicle registration records use the verb Insert where most other families in this class
        ''' use Add. A search for names containing Add therefore misses VehicleRegInfoInsert.
        ''' </summary>
        Private VehicleRegInfoInsertOperationCompleted As System.Threading.SendOrPostCallback
        Private VehicleRegInfoUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private VehicleRegInfoDeleteOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' GetAccAlertSetByTerminalid and CmdAccAlert, which comes further down, share AccAlert in
        ''' their names. They are still separate operations with separate fields.
        ''' </summary>
        Private GetAccAlertSetByTerminalidOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The FiveData fields from here to GetFiveDataByDate cover Add, Update and Delete by ID,
        ''' plus reads keyed by ID, search type, DocNum variants, ProjName, TID or date.
        ''' GetLastPlanetDataByTid sits in the middle of them, and more FiveData fields appear
        ''' further down. This block is therefore neither a complete nor an exclusive list of
        ''' FiveData operations.
        ''' </summary>
        Private AddFiveDataWithDetailOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateFiveDataWithDetailByIDOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteFiveDataByIDOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataByIDOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataBySearchTypeOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' GetFiveDataByDocNum has three variants here, with the suffixes DuiChang, Project and
        ''' ForTrack. The stems overlap, but a subscription to GetFiveDataByDocNumCompleted does not
        ''' cover any of the suffixed variants.
        ''' </summary>
        Private GetFiveDataByDocNumDuiChangOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataByDocNumProjectOperationCompleted As System.Threading.SendOrPostCallback
        Private GetSignedFailedFiveDataListByOaOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataByDocNumForTrackOperationCompleted As System.Threading.SendOrPostCallback
        Private GetLastPlanetDataByTidOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataByDocNumOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataByProjNameOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataByTIDOperationCompleted As System.Threading.SendOrPostCallback
        Private GetFiveDataByDateOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The DistanceTips fields cover two log reads, a refresh by Csn, and Update, Add and
        ''' Delete. DistanceTipsRefreshByCsn is an operation of its own, so its completion never
        ''' arrives through DistanceTipsUpdateCompleted.
        ''' </summary>
        Private GetDistanceTipsLogByDateOperationCompleted As System.Threading.SendOrPostCallback
        Private GetDistanceTipsLogNoBatchByCsnOperationCompleted As System.Threading.SendOrPostCallback
        Private DistanceTipsRefreshByCsnOperationCompleted As System.Threading.SendOrPostCallback
        Private DistanceTipsUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private DistanceTipsAddOperationCompleted As System.Threading.SendOrPostCallback
        Private DistanceTipsDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private GetMessagesByTidOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateGroupingOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' BatchVehicleRegInfoImport and BatchVehicleInfoImport differ only by Reg. A form that
        ''' starts both has to see both completion events before it can treat the whole import as
        ''' finished.
        ''' </summary>
        Private BatchVehicleRegInfoImportOperationCompleted As System.Threading.SendOrPostCallback
        Private BatchVehicleInfoImportOperationCompleted As System.Threading.SendOrPostCallback
        Private GetDriverWorkLogListOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Line, point and zone settings each have Get, MoveIn and MoveOut operations, and MoveOut
        ''' also has an All variant for each of the three. That makes twelve separate callbacks,
        ''' from GetLineSettings to MoveOutZoneAllSettings. A handler for
        ''' MoveOutLineSettingsCompleted does not hear MoveOutLineAllSettings completions.
        ''' </summary>
        Private GetLineSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private GetPointSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private GetZoneSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveInLineSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveInPointSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveInZoneSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveOutLineSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveOutPointSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveOutZoneSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveOutLineAllSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveOutPointAllSettingsOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveOutZoneAllSettingsOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' MoveUsersToOther, ExportAllUserinfoInCurrentUser, GetAllUnRegisterVehicles and
        ''' SyncUsersObjects sit together here, but each completes on its own event.
        ''' </summary>
        Private MoveUsersToOtherOperationCompleted As System.Threading.SendOrPostCallback
        Private ExportAllUserinfoInCurrentUserOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAllUnRegisterVehiclesOperationCompleted As System.Threading.SendOrPostCallback
        Private SyncUsersObjectsOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The FiveData search fields look up Sender, SendAddr, Carrier and RcvNameProject entries.
        ''' The CategoryCode group pairs a search with Delete, Update and Add. Categories, contracts
        ''' and month reports use the verb Update, while year and daily reports use Modify. There is
        ''' no FiveDataYearReportUpdate or FiveDataDailyReportUpdate among these fields.
        ''' </summary>
        Private FiveDataSearchSenderOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataSearchSendAddrOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataSearchCarrierOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataSearchRcvNameProjectOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataSearchCategoryCodeOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataDeleteCategoryCodeOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataUpdateCategoryCodeOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataAddCategoryCodeOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataContractSearchOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataContractDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataContractUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataContractAddOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataYearReportSearchOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataYearReportDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataYearReportModifyOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataYearReportAddOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataMonthReportSearchOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataMonthReportDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataMonthReportUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataMonthReportAddOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataDailyReportModifyOperationCompleted As System.Threading.SendOrPostCallback
        Private FiveDataCountReportOperationCompleted As System.Threading.SendOrPostCallback
        Private GetPlanetDataByFivedatanumOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' WuLiuStore and WuLiuVendors follow the same five-part shape: query by exact Id, query by
        ''' IdLike, Add, Update and Delete. That symmetry is a convention of the names and nothing
        ''' in the class enforces it, so each family has to be checked on its own when one of them
        ''' changes.
        ''' </summary>
        Private WuLiuStoreQueryByStoreIdOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuStoreQueryByStoreIdLikeOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuStoreAddOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuStoreUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuStoreDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuVendorsQueryByVendorIdOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuVendorsQueryByVendorIdLikeOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuVendorsAddOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuVendorsUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private WuLiuVendorsDeleteOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' AddUsersBatch and GetHighWayInfo stand alone. Neither has a matching update or delete
        ''' field in this class.
        ''' </summary>
        Private AddUsersBatchOperationCompleted As System.Threading.SendOrPostCallback
        Private GetHighWayInfoOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The SharePoint fields are keyed by center for Add, Get and Delete, and by Terminalid or
        ''' Imei for Get only. DeleteSharePointListByCenter has no per-terminal counterpart among
        ''' these fields.
        ''' </summary>
        Private AddSharePointByCenterOperationCompleted As System.Threading.SendOrPostCallback
        Private GetSharePointListByCenterOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteSharePointListByCenterOperationCompleted As System.Threading.SendOrPostCallback
        Private GetSharePointListByTerminalidOperationCompleted As System.Threading.SendOrPostCallback
        Private GetSharePointListByImeiOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The four GetZenriRen fields that follow are named as reads keyed by FiveDataID or OA.
        ''' Each keeps its own callback and reports on its own event.
        ''' </summary>
        Private GetZenriRenOnlineReportListByFiveDataIDOperationCompleted As System.Threading.SendOrPostCallback
        Private GetZenriRenUnXieHuoFDListByOAOperationCompleted As System.Threading.SendOrPostCallback
        Private GetZenriRenUnSignedFDListByOAOperationCompleted As System.Threading.SendOrPostCallback
        Private GetZenriRenSignedResultOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' CmdTaxiRunningInfoReport sits here, well away from the other Cmd fields further down. A
        ''' search by the Cmd prefix finds it, but reading only the Cmd block lower in the list
        ''' would miss it.
        ''' </summary>
        Private CmdTaxiRunningInfoReportOperationCompleted As System.Threading.SendOrPostCallback
        Private RemoveGroupsFromUserOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The two DownloadVoiceData operations are keyed by Channelid and by Tid. A player that
        ''' can start downloads either way has to subscribe to both completion events, because a
        ''' download started by Tid never completes through the Channelid event.
        ''' </summary>
        Private DownloadVoiceDataByUserChannelidOperationCompleted As System.Threading.SendOrPostCallback
        Private DownloadVoiceDataByUserTidOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Visual Basic identifiers ignore letter case. A new member whose name differs from an
        ''' existing one only in case would clash with it. For example, a "TaxiAddYueByTid" field
        ''' would collide with this one, because it differs from "TaxiAddYuEByTid" only by one
        ''' capital letter. The names here keep the spellings and casing they already have, and each
        ''' field stays paired by name with its event.
        ''' </summary>
        Private TaxiAddYuEByTidOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' TaxiUpdateYueByTid and TaxiQueryYueByUserId sit next to TaxiAddYuEByTid above, but all
        ''' three are separate operations. Add and Update complete on different events, so a display
        ''' refreshed from one handler does not refresh when the other operation finishes.
        ''' </summary>
        Private TaxiUpdateYueByTidOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiQueryYueByUserIdOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' TaxiQueryJiFeiRecord and TaxiQueryJiFeiDelete, further down, both begin with TaxiQuery,
        ''' yet the second is named for a delete. In this class, the TaxiQuery prefix alone does not
        ''' show whether an operation reads or writes.
        ''' </summary>
        Private TaxiQueryJiFeiRecordOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiQueryAckTotalLogOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiQueryAckTotalReportOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' TaxiQueryAckSmsCount and TaxiQueryAckSmsList are separate calls. A view that shows a
        ''' count beside a list gets the two results on two events, in either order, and may have to
        ''' wait for both before the view is consistent.
        ''' </summary>
        Private TaxiQueryAckSmsCountOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiQueryAckSmsListOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiSendSmsLcqxtOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' TaxiBlackPhoneAdd and TaxiBlackPhoneQuery are not adjacent, because TaxiQueryJiFeiDelete
        ''' sits between them.
        ''' </summary>
        Private TaxiBlackPhoneAddOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiQueryJiFeiDeleteOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiBlackPhoneQueryOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiCallUserinfoQueryByOpenidOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiCallMsgAddOperationCompleted As System.Threading.SendOrPostCallback
        Private TaxiQueryNearbyOperationCompleted As System.Threading.SendOrPostCallback
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' LogOut and SaveWeixinLogout are different operations, and so are Login, SaveWeixinLogin
        ''' and DengLu. A sign-out started while a sign-in is still pending completes independently
        ''' of it and can be reported first.
        ''' </summary>
        Private LogOutOperationCompleted As System.Threading.SendOrPostCallback
        Private SaveWeixinLogoutOperationCompleted As System.Threading.SendOrPostCallback
        Private SaveWeixinLoginOperationCompleted As System.Threading.SendOrPostCallback
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        Private GetUserinfoByWeixinOperationCompleted As System.Threading.SendOrPostCallback
        Private DengLuOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The Centersn lookups for groups, group trees and vehicles complete separately. A view
        ''' that shows groups together with their vehicles receives these results on different
        ''' events, and vehicle results can arrive before the groups they belong to.
        ''' </summary>
        Private GetGroupInfoListByCentersnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetGroupInfoListTreeByCentersnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleListByGroupIDCentersnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleListByCentersnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleInfoByTidOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Several list reads here are split by key, such as Username, Centersn or GroupID, or by
        ''' suffixes such as NoZip and ForZenriRen. Each variant is a distinct operation, and no
        ''' completion of one stands in for another.
        ''' </summary>
        Private GetVehicleInfoListByUsernameNoZipOperationCompleted As System.Threading.SendOrPostCallback
        Private GetTerminalListNotBindForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleListNotBindForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        Private GetVehicleListByUsernameOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' GetPlanetDataByTerminalidNoZip and GetPlanetDataByTerminalid are two separate
        ''' operations. A subscriber to GetPlanetDataByTerminalidCompleted receives nothing from the
        ''' NoZip call.
        ''' </summary>
        Private GetPlanetDataByTerminalidNoZipOperationCompleted As System.Threading.SendOrPostCallback
        Private GetPlanetDataByTerminalidOperationCompleted As System.Threading.SendOrPostCallback
        Private GetPlanetDataByCenterSNVehicleSNOperationCompleted As System.Threading.SendOrPostCallback
        Private GetPlanetDataWithReportOperationCompleted As System.Threading.SendOrPostCallback
        Private GetStopPointsReportOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Groups and vehicles under a CenterSn each get Update, Add and Delete fields. Vehicles
        ''' also have AddExistsVehicle and AddIMEIVehicle with the ForZenriRen suffix. That gives
        ''' three vehicle Add operations, so a screen that can add vehicles in all three ways has
        ''' three completion events to watch.
        ''' </summary>
        Private UpdateGroupByCenterSnGroupSnOperationCompleted As System.Threading.SendOrPostCallback
        Private AddGroupByCenterSnGroupSnOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteGroupByCenterSnGroupSnOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateVehicleByCenterSnVehicleSnOperationCompleted As System.Threading.SendOrPostCallback
        Private AddIMEIVehicleByCenterSnForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        Private AddVehicleByCenterSnVehicleSnOperationCompleted As System.Threading.SendOrPostCallback
        Private AddExistsVehicleByCenterSnVehicleSnOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteVehicleByCenterSnVehicleSnOperationCompleted As System.Threading.SendOrPostCallback
        Private QueryVehicleByCenterSnVehicleNoOperationCompleted As System.Threading.SendOrPostCallback
        Private QueryVehicleByCenterSnTerminalidOperationCompleted As System.Threading.SendOrPostCallback
        Private QueryVehicleByTerminalidForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The report fields from CmdNormalReport to CmdPhotoReport share the Cmd prefix with the
        ''' device commands lower down, but each is its own operation. CmdOilReportExtend and
        ''' CmdOilReportExtendOil are two distinct operations with two events.
        ''' </summary>
        Private CmdNormalReportOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdVehicleDistanceReportOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdOilReportExtendOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdOilReportExtendOilOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdDailyReportOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdPhotoReportOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' GetLastPlanetDataByCenterSNMultiVsn and GetAllLastPlanetDataByCenterSN are separate from
        ''' GetLastPlanetDataByTid in the FiveData block above. All three are named for last
        ''' PlanetData, each under a different key, and each has its own event.
        ''' </summary>
        Private GetLastPlanetDataByCenterSNMultiVsnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAllLastPlanetDataByCenterSNOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAllNextLevelSubUsersByCenterSNOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAllSubObjectByCenterSNOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' User create, modify and delete by CenterSN, the move operations and ChangeUserPwd each
        ''' have a field. Moving vehicles comes as two operations, MoveVehicleFromUser and
        ''' MoveVehicleToUser. If a caller uses both in sequence and the second depends on the
        ''' first, it has to start the second from the first one's completion.
        ''' </summary>
        Private CreateUserByCenterSNOperationCompleted As System.Threading.SendOrPostCallback
        Private ModifyUserByCenterSNOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteUserByCenterSNOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveVehicleFromUserOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveVehicleToUserOperationCompleted As System.Threading.SendOrPostCallback
        Private MoveGroupsToDstGroupOperationCompleted As System.Threading.SendOrPostCallback
        Private ChangeUserPwdOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' GetAlertLogByTid, GetAlertLogByVnoForZenriRen, GetAlertLog, UpdateAlertLogByTidDate and
        ''' GetLastestAlertLog are five distinct operations. An update does not report through any
        ''' of the read events.
        ''' </summary>
        Private GetAlertLogByTidOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAlertLogByVnoForZenriRenOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAlertLogOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateAlertLogByTidDateOperationCompleted As System.Threading.SendOrPostCallback
        Private GetLastestAlertLogOperationCompleted As System.Threading.SendOrPostCallback
        Private GetOprLogOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The map reads here are spelled GetMapAdditionals, while the update, add and delete
        ''' fields further down are spelled MapAddtionals. Both spellings are used as they stand, so
        ''' a search for either spelling alone finds only part of the map operations.
        ''' </summary>
        Private GetMapAdditionalsSingleOperationCompleted As System.Threading.SendOrPostCallback
        Private GetMapAdditionalsOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' ComOilSet and OilOmSet each have a Get and an Update by Vsn. The OilOmSample family has
        ''' Import, a list read, Update, Delete and Insert. ImportDrivers sits among the OilOmSample
        ''' fields, although its name does not belong to any oil family.
        ''' </summary>
        Private GetComOilSetByVsnOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateComOilSetByVsnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetOilOmSetByVsnOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateOilOmSetByVsnOperationCompleted As System.Threading.SendOrPostCallback
        Private ImportOilOmSampleOperationCompleted As System.Threading.SendOrPostCallback
        Private GetOilOmSampleListOperationCompleted As System.Threading.SendOrPostCallback
        Private ImportDriversOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateOilOmSampleOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteOilOmSampleOperationCompleted As System.Threading.SendOrPostCallback
        Private InsertOilOmSampleOperationCompleted As System.Threading.SendOrPostCallback
        Private GetUpdateLogOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Points, lines and regions each have Update, Add and Delete fields, nine in all.
        ''' GetAndroidUpdateFile is declared between DeleteMapAddtionalsLine and
        ''' DeleteMapAddtionalsRegion, so those nine do not form one unbroken block.
        ''' </summary>
        Private UpdateMapAddtionalsPointOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateMapAddtionalsLineOperationCompleted As System.Threading.SendOrPostCallback
        Private UpdateMapAddtionalsRegionOperationCompleted As System.Threading.SendOrPostCallback
        Private AddMapAddtionalsPointOperationCompleted As System.Threading.SendOrPostCallback
        Private AddMapAddtionalsLineOperationCompleted As System.Threading.SendOrPostCallback
        Private AddMapAddtionalsRegionOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteMapAddtionalsPointOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteMapAddtionalsLineOperationCompleted As System.Threading.SendOrPostCallback
        Private GetAndroidUpdateFileOperationCompleted As System.Threading.SendOrPostCallback
        Private DeleteMapAddtionalsRegionOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The online and offline vehicle reports by Centersn are separate operations, with
        ''' GetWorkStateReport declared between them.
        ''' </summary>
        Private GetOnlineVehicleReportByCentersnOperationCompleted As System.Threading.SendOrPostCallback
        Private GetWorkStateReportOperationCompleted As System.Threading.SendOrPostCallback
        Private GetOfflineVehicleReportByCentersnOperationCompleted As System.Threading.SendOrPostCallback
        Private ConvertIp2CoorOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The device command fields run from CmdQuery to CmdSleep. Each command has exactly one
        ''' field here. Commands that look related, such as CmdQuery and CmdVoiceQueryPara, do not
        ''' share a callback.
        ''' </summary>
        Private CmdQueryOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdCutOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdOverSpeedOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdTimeIntervalOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdSendMsgOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdModifyIdOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdModifyIpOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' The CmdVoice group here has seven operations: QueryPara, ModifyServer,
        ''' ModifyListenChannel, ModifyLockStatus, MoidfySpkChannel, Adv and OpenClose. A voice
        ''' control panel that issues several of them needs a handler for each event it cares about.
        ''' </summary>
        Private CmdVoiceQueryParaOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdVoiceModifyServerOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdVoiceModifyListenChannelOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdVoiceModifyLockStatusOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdVoiceMoidfySpkChannelOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdVoiceAdvOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdVoiceOpenCloseOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' CmdCancelAlert and CmdSetShakeAlert, and the alert commands CmdAccAlert,
        ''' CmdLowSpeedAlert and CmdStopLongTimeAlert further down, are each separate operations. No
        ''' single alert callback covers them all.
        ''' </summary>
        Private CmdCancelAlertOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdSetShakeAlertOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdCtrlEquipmentForZFXOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdListenOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdResetOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' CmdTakePhoto and CmdAutoTakePhoto are separate operations, and so is CmdPhotoReport
        ''' above. Code that shows photo command results must choose events by their full names.
        ''' </summary>
        Private CmdTakePhotoOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdPositionOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdTransMsgOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdAutoTakePhotoOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdAccAlertOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' CmdSetLTInterval, CmdTimeInterval and CmdDistanceInterval are three separate interval
        ''' commands spread across this list, each with its own field.
        ''' </summary>
        Private CmdSetLTIntervalOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdTransModeSelectOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdSetDistanceOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdUpdateOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdGuaiDianOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdDistanceIntervalOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdLowSpeedAlertOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdStopLongTimeAlertOperationCompleted As System.Threading.SendOrPostCallback
        Private CmdSleepOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' A Boolean field cannot record whether UseDefaultCredentials was ever assigned, because
        ''' an explicit False and the default look the same. This separate flag keeps that
        ''' distinction. It starts False, like every Boolean field in Visual Basic.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' One public event per web operation, named after the operation plus "Completed" and typed
        ''' by the matching "CompletedEventHandler" delegate. This list follows the same order as
        ''' the callback fields above, which makes a missing pair easy to spot. The order itself has
        ''' no effect on behaviour.
        ''' </summary>
        Public Event TaxiCallRecordQueryByPhoneCompleted As TaxiCallRecordQueryByPhoneCompletedEventHandler
        ''' <summary>
        ''' Visual Basic gives each event a hidden backing field named after the event plus "Event".
        ''' So no other member of this class may be named, for example,
        ''' "TaxiDriverAckRecordQueryByVnoCompletedEvent". RaiseEvent does nothing when no handler
        ''' is attached, so an operation can complete with no subscriber and no error.
        ''' </summary>
        Public Event TaxiDriverAckRecordQueryByVnoCompleted As TaxiDriverAckRecordQueryByVnoCompletedEventHandler
        ''' <summary>
        ''' An event keeps strong references to every subscribed handler. A window that attaches a
        ''' handler to a longer-lived MainService stays reachable until RemoveHandler is called or
        ''' the client itself is released.
        ''' </summary>
        Public Event TaxiCallUserinfoQueryByPhoneCompleted As TaxiCallUserinfoQueryByPhoneCompletedEventHandler
        ''' <summary>
        ''' Handlers run one after another in the order they were attached. An exception thrown by
        ''' one handler propagates out of RaiseEvent, and the handlers attached after it do not run
        ''' for that completion.
        ''' </summary>
        Public Event TaxiCallUserinfoRegisterCompleted As TaxiCallUserinfoRegisterCompletedEventHandler
        ''' <summary>
        ''' Every call to the same operation raises this one event. When several calls of one
        ''' operation are pending at once, a handler can only tell which call finished through the
        ''' user state supplied when that call was started.
        ''' </summary>
        Public Event TaxiCallUserinfoUpdateCompleted As TaxiCallUserinfoUpdateCompletedEventHandler
        ''' <summary>
        ''' To bind a handler with a Handles clause, the MainService variable must be declared
        ''' WithEvents. With a plain variable, attach handlers with AddHandler instead. Either way,
        ''' the handler's parameters must fit the delegate type named after As.
        ''' </summary>
        Public Event SearchVehicleListByRoadRectCompleted As SearchVehicleListByRoadRectCompletedEventHandler
        Public Event BatchZenriRenDailyReportSampleImportCompleted As BatchZenriRenDailyReportSampleImportCompletedEventHandler
        Public Event BatchZenriRenYearReportImportCompleted As BatchZenriRenYearReportImportCompletedEventHandler
        Public Event BatchZenriRenMonthReportImportCompleted As BatchZenriRenMonthReportImportCompletedEventHandler
        Public Event BatchZenriRenEntireReportImportCompleted As BatchZenriRenEntireReportImportCompletedEventHandler
        Public Event GetTaxiCallRecordByCsnDateCompleted As GetTaxiCallRecordByCsnDateCompletedEventHandler
        Public Event DeleteTaxiCallRecordBySnCompleted As DeleteTaxiCallRecordBySnCompletedEventHandler
        Public Event UpdateTaxiCallRecordBySnCompleted As UpdateTaxiCallRecordBySnCompletedEventHandler
        Public Event AddTaxiCallRecordCompleted As AddTaxiCallRecordCompletedEventHandler
        ''' <summary>
        ''' Attaching the same handler twice makes it run twice per completion. RemoveHandler
        ''' removes one attachment at a time, so after two AddHandler calls a single RemoveHandler
        ''' still leaves the handler running once.
        ''' </summary>
        Public Event GetTaxiVoiceCallRecordByDateVnoCompleted As GetTaxiVoiceCallRecordByDateVnoCompletedEventHandler
        Public Event GetTaxiVoiceCallRecordByDateTidCompleted As GetTaxiVoiceCallRecordByDateTidCompletedEventHandler
        Public Event GetTaxiVoiceCallRecordByDateCallPhoneCompleted As GetTaxiVoiceCallRecordByDateCallPhoneCompletedEventHandler
        Public Event GetTaxiVoiceCallRecordByDateCompleted As GetTaxiVoiceCallRecordByDateCompletedEventHandler
        Public Event TaxiCompanyInfoSearchListCompleted As TaxiCompanyInfoSearchListCompletedEventHandler
        Public Event TaxiCompanyInfoQueryCompleted As TaxiCompanyInfoQueryCompletedEventHandler
        Public Event TaxiCompanyInfoDeleteCompleted As TaxiCompanyInfoDeleteCompletedEventHandler
        Public Event TaxiCompanyInfoUpdateCompleted As TaxiCompanyInfoUpdateCompletedEventHandler
        Public Event TaxiCompanyInfoAddCompleted As TaxiCompanyInfoAddCompletedEventHandler
        Public Event GetZenriRenDailyReportCompleted As GetZenriRenDailyReportCompletedEventHandler
        ''' <summary>
        ''' RemoveHandler with a handler that was never attached does nothing and raises no error. A
        ''' window can therefore detach all its handlers when it closes without tracking which ones
        ''' are currently attached.
        ''' </summary>
        Public Event GetGaoDeTipsinfoCompleted As GetGaoDeTipsinfoCompletedEventHandler
        Public Event GetVehicleListInZonesCompleted As GetVehicleListInZonesCompletedEventHandler
        Public Event GetCurrentUrlCompleted As GetCurrentUrlCompletedEventHandler
        Public Event GetRoadTransReportCompleted As GetRoadTransReportCompletedEventHandler
        Public Event RoadOrdersSaveCompleted As RoadOrdersSaveCompletedEventHandler
        Public Event RoadOrdersQueryCompleted As RoadOrdersQueryCompletedEventHandler
        Public Event TangCiInfoQueryCompleted As TangCiInfoQueryCompletedEventHandler
        Public Event TransOrdersEndCompleted As TransOrdersEndCompletedEventHandler
        Public Event TransOrdersCancelCompleted As TransOrdersCancelCompletedEventHandler
        Public Event TransOrdersToOtherCompleted As TransOrdersToOtherCompletedEventHandler
        ''' <summary>
        ''' Only code inside MainService can use RaiseEvent on these events, because Visual Basic
        ''' does not let a derived class raise an event declared in its base class. A subclass that
        ''' wants its own behaviour on completion has to attach a handler instead.
        ''' </summary>
        Public Event TangCiInfoDeleteCompleted As TangCiInfoDeleteCompletedEventHandler
        Public Event TangCiInfoAddCompleted As TangCiInfoAddCompletedEventHandler
        Public Event RoadOrdersModifyCompleted As RoadOrdersModifyCompletedEventHandler
        Public Event RoadOrdersDeleteCompleted As RoadOrdersDeleteCompletedEventHandler
        Public Event GetDriversWorkLogByTidListCompleted As GetDriversWorkLogByTidListCompletedEventHandler
        Public Event GetDriversWorkLogByDriverCompleted As GetDriversWorkLogByDriverCompletedEventHandler
        Public Event TransOrdersQueryByRoadOrdersnCompleted As TransOrdersQueryByRoadOrdersnCompletedEventHandler
        Public Event TransOrdersQueryByDateCompleted As TransOrdersQueryByDateCompletedEventHandler
        Public Event TransOrdersQueryByDateRoadCompleted As TransOrdersQueryByDateRoadCompletedEventHandler
        Public Event TransOrdersVehicleStateCompleted As TransOrdersVehicleStateCompletedEventHandler
        ''' <summary>
        ''' A handler attached with AddHandler and a lambda can be removed only with that same
        ''' delegate instance. Keep the delegate in a variable if the window must detach it later.
        ''' Writing the lambda again in RemoveHandler creates a new delegate that does not match.
        ''' </summary>
        Public Event HistoryRoadinfoByRoadNameCompleted As HistoryRoadinfoByRoadNameCompletedEventHandler
        Public Event HistoryRoadinfoByDepDestCompleted As HistoryRoadinfoByDepDestCompletedEventHandler
        Public Event HistoryRoadinfoListNoDataCompleted As HistoryRoadinfoListNoDataCompletedEventHandler
        Public Event HistoryRoadinfoBySnCompleted As HistoryRoadinfoBySnCompletedEventHandler
        Public Event HistoryRoadinfoDeleteBySnCompleted As HistoryRoadinfoDeleteBySnCompletedEventHandler
        Public Event HistoryRoadinfoQueryAdviseByDepDesCompleted As HistoryRoadinfoQueryAdviseByDepDesCompletedEventHandler
        Public Event HistoryRoadinfoQueryAdviseForZenriRenCompleted As HistoryRoadinfoQueryAdviseForZenriRenCompletedEventHandler
        Public Event HistoryRoadinfoUpdateIsBestCompleted As HistoryRoadinfoUpdateIsBestCompletedEventHandler
        Public Event ZipCodeQueryCompleted As ZipCodeQueryCompletedEventHandler
        Public Event UserAdviseAddCompleted As UserAdviseAddCompletedEventHandler
        ''' <summary>
        ''' Visual Basic allows relaxed delegate conversion here, so a method with no parameters at
        ''' all can handle any of these events. Such a method cannot read the result or the error of
        ''' the call, which limits it to plain notification.
        ''' </summary>
        Public Event UserAdviseQueryByUsernameCompleted As UserAdviseQueryByUsernameCompletedEventHandler
        Public Event UserAdviseQueryByDateCompleted As UserAdviseQueryByDateCompletedEventHandler
        Public Event GetPlanetDataExport2ExcelCompleted As GetPlanetDataExport2ExcelCompletedEventHandler
        Public Event UpdateDriverCompleted As UpdateDriverCompletedEventHandler
        Public Event DeleteDriverVehicleCompleted As DeleteDriverVehicleCompletedEventHandler
        Public Event DeleteDriverCompleted As DeleteDriverCompletedEventHandler
        Public Event AddDriverCompleted As AddDriverCompletedEventHandler
        Public Event AddDriverWithVehicleForZenriRenCompleted As AddDriverWithVehicleForZenriRenCompletedEventHandler
        Public Event UpdateDriverVehicleLinkFromVehicleCompleted As UpdateDriverVehicleLinkFromVehicleCompletedEventHandler
        Public Event UpdateDriverVehicleLinkFromVehicleReginfoCompleted As UpdateDriverVehicleLinkFromVehicleReginfoCompletedEventHandler
        ''' <summary>
        ''' Assigning a new instance to a WithEvents variable moves every Handles binding from the
        ''' old instance to the new one, and setting the variable to Nothing removes them. Handlers
        ''' attached with AddHandler stay on the old instance and do not follow.
        ''' </summary>
        Public Event GetVehicleInfoByVnoLikeCompleted As GetVehicleInfoByVnoLikeCompletedEventHandler
        Public Event GetVehicleRegInfoByVnoLikeCompleted As GetVehicleRegInfoByVnoLikeCompletedEventHandler
        Public Event GetVehicleRegInfoByVnoLikeForZenriRenCompleted As GetVehicleRegInfoByVnoLikeForZenriRenCompletedEventHandler
        Public Event GetVehicleRegInfoByVnoCompleted As GetVehicleRegInfoByVnoCompletedEventHandler
        Public Event GetVehicleRegInfoListByCentersnCompleted As GetVehicleRegInfoListByCentersnCompletedEventHandler
        Public Event GetAllVehicleRegInfoNoZipPublicCompleted As GetAllVehicleRegInfoNoZipPublicCompletedEventHandler
        Public Event VehicleRegInfoInsertCompleted As VehicleRegInfoInsertCompletedEventHandler
        Public Event VehicleRegInfoUpdateCompleted As VehicleRegInfoUpdateCompletedEventHandler
        Public Event VehicleRegInfoDeleteCompleted As VehicleRegInfoDeleteCompletedEventHandler
        Public Event GetAccAlertSetByTerminalidCompleted As GetAccAlertSetByTerminalidCompletedEventHandler
        ''' <summary>
        ''' One method may list several of these events in its Handles clause if its parameters fit
        ''' every delegate named. If it does, the sender and the event arguments are all it has to
        ''' tell the operations apart.
        ''' </summary>
        Public Event AddFiveDataWithDetailCompleted As AddFiveDataWithDetailCompletedEventHandler
        Public Event UpdateFiveDataWithDetailByIDCompleted As UpdateFiveDataWithDetailByIDCompletedEventHandler
        Public Event DeleteFiveDataByIDCompleted As DeleteFiveDataByIDCompletedEventHandler
        Public Event GetFiveDataByIDCompleted As GetFiveDataByIDCompletedEventHandler
        Public Event GetFiveDataBySearchTypeCompleted As GetFiveDataBySearchTypeCompletedEventHandler
        Public Event GetFiveDataByDocNumDuiChangCompleted As GetFiveDataByDocNumDuiChangCompletedEventHandler
        Public Event GetFiveDataByDocNumProjectCompleted As GetFiveDataByDocNumProjectCompletedEventHandler
        Public Event GetSignedFailedFiveDataListByOaCompleted As GetSignedFailedFiveDataListByOaCompletedEventHandler
        Public Event GetFiveDataByDocNumForTrackCompleted As GetFiveDataByDocNumForTrackCompletedEventHandler
        Public Event GetLastPlanetDataByTidCompleted As GetLastPlanetDataByTidCompletedEventHandler
        Public Event GetFiveDataByDocNumCompleted As GetFiveDataByDocNumCompletedEventHandler
        Public Event GetFiveDataByProjNameCompleted As GetFiveDataByProjNameCompletedEventHandler
        Public Event GetFiveDataByTIDCompleted As GetFiveDataByTIDCompletedEventHandler
        Public Event GetFiveDataByDateCompleted As GetFiveDataByDateCompletedEventHandler
        Public Event GetDistanceTipsLogByDateCompleted As GetDistanceTipsLogByDateCompletedEventHandler
        Public Event GetDistanceTipsLogNoBatchByCsnCompleted As GetDistanceTipsLogNoBatchByCsnCompletedEventHandler
        Public Event DistanceTipsRefreshByCsnCompleted As DistanceTipsRefreshByCsnCompletedEventHandler
        Public Event DistanceTipsUpdateCompleted As DistanceTipsUpdateCompletedEventHandler
        Public Event DistanceTipsAddCompleted As DistanceTipsAddCompletedEventHandler
        Public Event DistanceTipsDeleteCompleted As DistanceTipsDeleteCompletedEventHandler
        ''' <summary>
        ''' These events are declared without a Custom Event block. Adding and removing handlers
        ''' therefore uses the default Visual Basic behaviour, and nothing in this class observes
        ''' subscriptions as they come and go.
        ''' </summary>
        Public Event GetMessagesByTidCompleted As GetMessagesByTidCompletedEventHandler
        Public Event UpdateGroupingCompleted As UpdateGroupingCompletedEventHandler
        Public Event BatchVehicleRegInfoImportCompleted As BatchVehicleRegInfoImportCompletedEventHandler
        Public Event BatchVehicleInfoImportCompleted As BatchVehicleInfoImportCompletedEventHandler
        Public Event GetDriverWorkLogListCompleted As GetDriverWorkLogListCompletedEventHandler
        Public Event GetLineSettingsCompleted As GetLineSettingsCompletedEventHandler
        Public Event GetPointSettingsCompleted As GetPointSettingsCompletedEventHandler
        Public Event GetZoneSettingsCompleted As GetZoneSettingsCompletedEventHandler
        Public Event MoveInLineSettingsCompleted As MoveInLineSettingsCompletedEventHandler
        Public Event MoveInPointSettingsCompleted As MoveInPointSettingsCompletedEventHandler
        Public Event MoveInZoneSettingsCompleted As MoveInZoneSettingsCompletedEventHandler
        Public Event MoveOutLineSettingsCompleted As MoveOutLineSettingsCompletedEventHandler
        Public Event MoveOutPointSettingsCompleted As MoveOutPointSettingsCompletedEventHandler
        Public Event MoveOutZoneSettingsCompleted As MoveOutZoneSettingsCompletedEventHandler
        Public Event MoveOutLineAllSettingsCompleted As MoveOutLineAllSettingsCompletedEventHandler
        Public Event MoveOutPointAllSettingsCompleted As MoveOutPointAllSettingsCompletedEventHandler
        Public Event MoveOutZoneAllSettingsCompleted As MoveOutZoneAllSettingsCompletedEventHandler
        Public Event MoveUsersToOtherCompleted As MoveUsersToOtherCompletedEventHandler
        Public Event ExportAllUserinfoInCurrentUserCompleted As ExportAllUserinfoInCurrentUserCompletedEventHandler
        Public Event GetAllUnRegisterVehiclesCompleted As GetAllUnRegisterVehiclesCompletedEventHandler
        Public Event SyncUsersObjectsCompleted As SyncUsersObjectsCompletedEventHandler
        Public Event FiveDataSearchSenderCompleted As FiveDataSearchSenderCompletedEventHandler
        Public Event FiveDataSearchSendAddrCompleted As FiveDataSearchSendAddrCompletedEventHandler
        Public Event FiveDataSearchCarrierCompleted As FiveDataSearchCarrierCompletedEventHandler
        Public Event FiveDataSearchRcvNameProjectCompleted As FiveDataSearchRcvNameProjectCompletedEventHandler
        Public Event FiveDataSearchCategoryCodeCompleted As FiveDataSearchCategoryCodeCompletedEventHandler
        Public Event FiveDataDeleteCategoryCodeCompleted As FiveDataDeleteCategoryCodeCompletedEventHandler
        Public Event FiveDataUpdateCategoryCodeCompleted As FiveDataUpdateCategoryCodeCompletedEventHandler
        Public Event FiveDataAddCategoryCodeCompleted As FiveDataAddCategoryCodeCompletedEventHandler
        Public Event FiveDataContractSearchCompleted As FiveDataContractSearchCompletedEventHandler
        Public Event FiveDataContractDeleteCompleted As FiveDataContractDeleteCompletedEventHandler
        Public Event FiveDataContractUpdateCompleted As FiveDataContractUpdateCompletedEventHandler
        Public Event FiveDataContractAddCompleted As FiveDataContractAddCompletedEventHandler
        ''' <summary>
        ''' The year report events use Modify and the month report events use Update, matching their
        ''' fields. Wiring a handler means copying the exact verb, because
        ''' FiveDataMonthReportModifyCompleted and FiveDataYearReportUpdateCompleted are not among
        ''' these events.
        ''' </summary>
        Public Event FiveDataYearReportSearchCompleted As FiveDataYearReportSearchCompletedEventHandler
        Public Event FiveDataYearReportDeleteCompleted As FiveDataYearReportDeleteCompletedEventHandler
        Public Event FiveDataYearReportModifyCompleted As FiveDataYearReportModifyCompletedEventHandler
        Public Event FiveDataYearReportAddCompleted As FiveDataYearReportAddCompletedEventHandler
        Public Event FiveDataMonthReportSearchCompleted As FiveDataMonthReportSearchCompletedEventHandler
        Public Event FiveDataMonthReportDeleteCompleted As FiveDataMonthReportDeleteCompletedEventHandler
        Public Event FiveDataMonthReportUpdateCompleted As FiveDataMonthReportUpdateCompletedEventHandler
        Public Event FiveDataMonthReportAddCompleted As FiveDataMonthReportAddCompletedEventHandler
        Public Event FiveDataDailyReportModifyCompleted As FiveDataDailyReportModifyCompletedEventHandler
        Public Event FiveDataCountReportCompleted As FiveDataCountReportCompletedEventHandler
        Public Event GetPlanetDataByFivedatanumCompleted As GetPlanetDataByFivedatanumCompletedEventHandler
        ''' <summary>
        ''' Exact-Id and IdLike queries report on different events. A search box that switches
        ''' between exact and partial matching must listen to both.
        ''' </summary>
        Public Event WuLiuStoreQueryByStoreIdCompleted As WuLiuStoreQueryByStoreIdCompletedEventHandler
        Public Event WuLiuStoreQueryByStoreIdLikeCompleted As WuLiuStoreQueryByStoreIdLikeCompletedEventHandler
        Public Event WuLiuStoreAddCompleted As WuLiuStoreAddCompletedEventHandler
        Public Event WuLiuStoreUpdateCompleted As WuLiuStoreUpdateCompletedEventHandler
        Public Event WuLiuStoreDeleteCompleted As WuLiuStoreDeleteCompletedEventHandler
        Public Event WuLiuVendorsQueryByVendorIdCompleted As WuLiuVendorsQueryByVendorIdCompletedEventHandler
        Public Event WuLiuVendorsQueryByVendorIdLikeCompleted As WuLiuVendorsQueryByVendorIdLikeCompletedEventHandler
        Public Event WuLiuVendorsAddCompleted As WuLiuVendorsAddCompletedEventHandler
        Public Event WuLiuVendorsUpdateCompleted As WuLiuVendorsUpdateCompletedEventHandler
        Public Event WuLiuVendorsDeleteCompleted As WuLiuVendorsDeleteCompletedEventHandler
        Public Event AddUsersBatchCompleted As AddUsersBatchCompletedEventHandler
        Public Event GetHighWayInfoCompleted As GetHighWayInfoCompletedEventHandler
        Public Event AddSharePointByCenterCompleted As AddSharePointByCenterCompletedEventHandler
        Public Event GetSharePointListByCenterCompleted As GetSharePointListByCenterCompletedEventHandler
        Public Event DeleteSharePointListByCenterCompleted As DeleteSharePointListByCenterCompletedEventHandler
        Public Event GetSharePointListByTerminalidCompleted As GetSharePointListByTerminalidCompletedEventHandler
        Public Event GetSharePointListByImeiCompleted As GetSharePointListByImeiCompletedEventHandler
        Public Event GetZenriRenOnlineReportListByFiveDataIDCompleted As GetZenriRenOnlineReportListByFiveDataIDCompletedEventHandler
        Public Event GetZenriRenUnXieHuoFDListByOACompleted As GetZenriRenUnXieHuoFDListByOACompletedEventHandler
        Public Event GetZenriRenUnSignedFDListByOACompleted As GetZenriRenUnSignedFDListByOACompletedEventHandler
        Public Event GetZenriRenSignedResultCompleted As GetZenriRenSignedResultCompletedEventHandler
        Public Event CmdTaxiRunningInfoReportCompleted As CmdTaxiRunningInfoReportCompletedEventHandler
        Public Event RemoveGroupsFromUserCompleted As RemoveGroupsFromUserCompletedEventHandler
        Public Event DownloadVoiceDataByUserChannelidCompleted As DownloadVoiceDataByUserChannelidCompletedEventHandler
        Public Event DownloadVoiceDataByUserTidCompleted As DownloadVoiceDataByUserTidCompletedEventHandler
        Public Event TaxiAddYuEByTidCompleted As TaxiAddYuEByTidCompletedEventHandler
        Public Event TaxiUpdateYueByTidCompleted As TaxiUpdateYueByTidCompletedEventHandler
        Public Event TaxiQueryYueByUserIdCompleted As TaxiQueryYueByUserIdCompletedEventHandler
        Public Event TaxiQueryJiFeiRecordCompleted As TaxiQueryJiFeiRecordCompletedEventHandler
        Public Event TaxiQueryAckTotalLogCompleted As TaxiQueryAckTotalLogCompletedEventHandler
        Public Event TaxiQueryAckTotalReportCompleted As TaxiQueryAckTotalReportCompletedEventHandler
        Public Event TaxiQueryAckSmsCountCompleted As TaxiQueryAckSmsCountCompletedEventHandler
        Public Event TaxiQueryAckSmsListCompleted As TaxiQueryAckSmsListCompletedEventHandler
        Public Event TaxiSendSmsLcqxtCompleted As TaxiSendSmsLcqxtCompletedEventHandler
        Public Event TaxiBlackPhoneAddCompleted As TaxiBlackPhoneAddCompletedEventHandler
        Public Event TaxiQueryJiFeiDeleteCompleted As TaxiQueryJiFeiDeleteCompletedEventHandler
        Public Event TaxiBlackPhoneQueryCompleted As TaxiBlackPhoneQueryCompletedEventHandler
        Public Event TaxiCallUserinfoQueryByOpenidCompleted As TaxiCallUserinfoQueryByOpenidCompletedEventHandler
        Public Event TaxiCallMsgAddCompleted As TaxiCallMsgAddCompletedEventHandler
        Public Event TaxiQueryNearbyCompleted As TaxiQueryNearbyCompletedEventHandler
        ''' <summary>
        ''' These events are public members. Renaming one breaks every AddHandler statement and
        ''' every Handles clause that refers to it, even when the web operation on the server is
        ''' unchanged.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        ''' <summary>
        ''' LogOutCompleted and LoginCompleted are separate events. A window that signs out and then
        ''' closes must keep its LogOutCompleted handler attached until that event has run if it has
        ''' to act on the outcome.
        ''' </summary>
        Public Event LogOutCompleted As LogOutCompletedEventHandler
        Public Event SaveWeixinLogoutCompleted As SaveWeixinLogoutCompletedEventHandler
        Public Event SaveWeixinLoginCompleted As SaveWeixinLoginCompletedEventHandler
        Public Event LoginCompleted As LoginCompletedEventHandler
        Public Event GetUserinfoByWeixinCompleted As GetUserinfoByWeixinCompletedEventHandler
        ''' <summary>
        ''' DengLuCompleted and LoginCompleted are distinct events. A sign-in screen must listen on
        ''' the one that matches the call it starts.
        ''' </summary>
        Public Event DengLuCompleted As DengLuCompletedEventHandler
        Public Event GetGroupInfoListByCentersnCompleted As GetGroupInfoListByCentersnCompletedEventHandler
        Public Event GetGroupInfoListTreeByCentersnCompleted As GetGroupInfoListTreeByCentersnCompletedEventHandler
        Public Event GetVehicleListByGroupIDCentersnCompleted As GetVehicleListByGroupIDCentersnCompletedEventHandler
        Public Event GetVehicleListByCentersnCompleted As GetVehicleListByCentersnCompletedEventHandler
        Public Event GetVehicleInfoByTidCompleted As GetVehicleInfoByTidCompletedEventHandler
        Public Event GetVehicleInfoListByUsernameNoZipCompleted As GetVehicleInfoListByUsernameNoZipCompletedEventHandler
        Public Event GetTerminalListNotBindForZenriRenCompleted As GetTerminalListNotBindForZenriRenCompletedEventHandler
        Public Event GetVehicleListNotBindForZenriRenCompleted As GetVehicleListNotBindForZenriRenCompletedEventHandler
        Public Event GetVehicleListByUsernameCompleted As GetVehicleListByUsernameCompletedEventHandler
        Public Event GetPlanetDataByTerminalidNoZipCompleted As GetPlanetDataByTerminalidNoZipCompletedEventHandler
        Public Event GetPlanetDataByTerminalidCompleted As GetPlanetDataByTerminalidCompletedEventHandler
        Public Event GetPlanetDataByCenterSNVehicleSNCompleted As GetPlanetDataByCenterSNVehicleSNCompletedEventHandler
        Public Event GetPlanetDataWithReportCompleted As GetPlanetDataWithReportCompletedEventHandler
        Public Event GetStopPointsReportCompleted As GetStopPointsReportCompletedEventHandler
        Public Event UpdateGroupByCenterSnGroupSnCompleted As UpdateGroupByCenterSnGroupSnCompletedEventHandler
        Public Event AddGroupByCenterSnGroupSnCompleted As AddGroupByCenterSnGroupSnCompletedEventHandler
        Public Event DeleteGroupByCenterSnGroupSnCompleted As DeleteGroupByCenterSnGroupSnCompletedEventHandler
        Public Event UpdateVehicleByCenterSnVehicleSnCompleted As UpdateVehicleByCenterSnVehicleSnCompletedEventHandler
        Public Event AddIMEIVehicleByCenterSnForZenriRenCompleted As AddIMEIVehicleByCenterSnForZenriRenCompletedEventHandler
        Public Event AddVehicleByCenterSnVehicleSnCompleted As AddVehicleByCenterSnVehicleSnCompletedEventHandler
        Public Event AddExistsVehicleByCenterSnVehicleSnCompleted As AddExistsVehicleByCenterSnVehicleSnCompletedEventHandler
        Public Event DeleteVehicleByCenterSnVehicleSnCompleted As DeleteVehicleByCenterSnVehicleSnCompletedEventHandler
        Public Event QueryVehicleByCenterSnVehicleNoCompleted As QueryVehicleByCenterSnVehicleNoCompletedEventHandler
        Public Event QueryVehicleByCenterSnTerminalidCompleted As QueryVehicleByCenterSnTerminalidCompletedEventHandler
        Public Event QueryVehicleByTerminalidForZenriRenCompleted As QueryVehicleByTerminalidForZenriRenCompletedEventHandler
        Public Event CmdNormalReportCompleted As CmdNormalReportCompletedEventHandler
        Public Event CmdVehicleDistanceReportCompleted As CmdVehicleDistanceReportCompletedEventHandler
        Public Event CmdOilReportExtendCompleted As CmdOilReportExtendCompletedEventHandler
        Public Event CmdOilReportExtendOilCompleted As CmdOilReportExtendOilCompletedEventHandler
        Public Event CmdDailyReportCompleted As CmdDailyReportCompletedEventHandler
        Public Event CmdPhotoReportCompleted As CmdPhotoReportCompletedEventHandler
        Public Event GetLastPlanetDataByCenterSNMultiVsnCompleted As GetLastPlanetDataByCenterSNMultiVsnCompletedEventHandler
        Public Event GetAllLastPlanetDataByCenterSNCompleted As GetAllLastPlanetDataByCenterSNCompletedEventHandler
        Public Event GetAllNextLevelSubUsersByCenterSNCompleted As GetAllNextLevelSubUsersByCenterSNCompletedEventHandler
        Public Event GetAllSubObjectByCenterSNCompleted As GetAllSubObjectByCenterSNCompletedEventHandler
        ''' <summary>
        ''' Visual Basic also ignores case when it resolves the event name in a Handles or
        ''' AddHandler clause. So CreateUserByCenterSnCompleted, written with a lowercase n, binds
        ''' to this same event.
        ''' </summary>
        Public Event CreateUserByCenterSNCompleted As CreateUserByCenterSNCompletedEventHandler
        Public Event ModifyUserByCenterSNCompleted As ModifyUserByCenterSNCompletedEventHandler
        Public Event DeleteUserByCenterSNCompleted As DeleteUserByCenterSNCompletedEventHandler
        Public Event MoveVehicleFromUserCompleted As MoveVehicleFromUserCompletedEventHandler
        Public Event MoveVehicleToUserCompleted As MoveVehicleToUserCompletedEventHandler
        Public Event MoveGroupsToDstGroupCompleted As MoveGroupsToDstGroupCompletedEventHandler
        Public Event ChangeUserPwdCompleted As ChangeUserPwdCompletedEventHandler
        Public Event GetAlertLogByTidCompleted As GetAlertLogByTidCompletedEventHandler
        Public Event GetAlertLogByVnoForZenriRenCompleted As GetAlertLogByVnoForZenriRenCompletedEventHandler
        Public Event GetAlertLogCompleted As GetAlertLogCompletedEventHandler
        Public Event UpdateAlertLogByTidDateCompleted As UpdateAlertLogByTidDateCompletedEventHandler
        Public Event GetLastestAlertLogCompleted As GetLastestAlertLogCompletedEventHandler
        Public Event GetOprLogCompleted As GetOprLogCompletedEventHandler
        Public Event GetMapAdditionalsSingleCompleted As GetMapAdditionalsSingleCompletedEventHandler
        Public Event GetMapAdditionalsCompleted As GetMapAdditionalsCompletedEventHandler
        Public Event GetComOilSetByVsnCompleted As GetComOilSetByVsnCompletedEventHandler
        Public Event UpdateComOilSetByVsnCompleted As UpdateComOilSetByVsnCompletedEventHandler
        Public Event GetOilOmSetByVsnCompleted As GetOilOmSetByVsnCompletedEventHandler
        Public Event UpdateOilOmSetByVsnCompleted As UpdateOilOmSetByVsnCompletedEventHandler
        Public Event ImportOilOmSampleCompleted As ImportOilOmSampleCompletedEventHandler
        Public Event GetOilOmSampleListCompleted As GetOilOmSampleListCompletedEventHandler
        Public Event ImportDriversCompleted As ImportDriversCompletedEventHandler
        Public Event UpdateOilOmSampleCompleted As UpdateOilOmSampleCompletedEventHandler
        Public Event DeleteOilOmSampleCompleted As DeleteOilOmSampleCompletedEventHandler
        Public Event InsertOilOmSampleCompleted As InsertOilOmSampleCompletedEventHandler
        Public Event GetUpdateLogCompleted As GetUpdateLogCompletedEventHandler
        Public Event UpdateMapAddtionalsPointCompleted As UpdateMapAddtionalsPointCompletedEventHandler
        Public Event UpdateMapAddtionalsLineCompleted As UpdateMapAddtionalsLineCompletedEventHandler
        Public Event UpdateMapAddtionalsRegionCompleted As UpdateMapAddtionalsRegionCompletedEventHandler
        Public Event AddMapAddtionalsPointCompleted As AddMapAddtionalsPointCompletedEventHandler
        Public Event AddMapAddtionalsLineCompleted As AddMapAddtionalsLineCompletedEventHandler
        Public Event AddMapAddtionalsRegionCompleted As AddMapAddtionalsRegionCompletedEventHandler
        Public Event DeleteMapAddtionalsPointCompleted As DeleteMapAddtionalsPointCompletedEventHandler
        Public Event DeleteMapAddtionalsLineCompleted As DeleteMapAddtionalsLineCompletedEventHandler
        ''' <summary>
        ''' The callback field and the event for each operation must keep the same operation name,
        ''' as every pair in this class does.
        ''' </summary>
        Public Event GetAndroidUpdateFileCompleted As GetAndroidUpdateFileCompletedEventHandler
        Public Event DeleteMapAddtionalsRegionCompleted As DeleteMapAddtionalsRegionCompletedEventHandler
        Public Event GetOnlineVehicleReportByCentersnCompleted As GetOnlineVehicleReportByCentersnCompletedEventHandler
        Public Event GetWorkStateReportCompleted As GetWorkStateReportCompletedEventHandler
        Public Event GetOfflineVehicleReportByCentersnCompleted As GetOfflineVehicleReportByCentersnCompletedEventHandler
        Public Event ConvertIp2CoorCompleted As ConvertIp2CoorCompletedEventHandler
        Public Event CmdQueryCompleted As CmdQueryCompletedEventHandler
        Public Event CmdCutCompleted As CmdCutCompletedEventHandler
        Public Event CmdOverSpeedCompleted As CmdOverSpeedCompletedEventHandler
        Public Event CmdTimeIntervalCompleted As CmdTimeIntervalCompletedEventHandler
        Public Event CmdSendMsgCompleted As CmdSendMsgCompletedEventHandler
        Public Event CmdModifyIdCompleted As CmdModifyIdCompletedEventHandler
        Public Event CmdModifyIpCompleted As CmdModifyIpCompletedEventHandler
        Public Event CmdVoiceQueryParaCompleted As CmdVoiceQueryParaCompletedEventHandler
        Public Event CmdVoiceModifyServerCompleted As CmdVoiceModifyServerCompletedEventHandler
        Public Event CmdVoiceModifyListenChannelCompleted As CmdVoiceModifyListenChannelCompletedEventHandler
        Public Event CmdVoiceModifyLockStatusCompleted As CmdVoiceModifyLockStatusCompletedEventHandler
        ''' <summary>
        ''' Names are used exactly as they are spelled here, and the spelling is part of the public
        ''' member name. Changing the spelling of this event, or of "GetLastWebCommansCompleted" and
        ''' "GetLastestAlertLogCompleted", renames a public member. Code that subscribes under the
        ''' old name would then stop compiling.
        ''' </summary>
        Public Event CmdVoiceMoidfySpkChannelCompleted As CmdVoiceMoidfySpkChannelCompletedEventHandler
        Public Event CmdVoiceAdvCompleted As CmdVoiceAdvCompletedEventHandler
        Public Event CmdVoiceOpenCloseCompleted As CmdVoiceOpenCloseCompletedEventHandler
        Public Event CmdCancelAlertCompleted As CmdCancelAlertCompletedEventHandler
        Public Event CmdSetShakeAlertCompleted As CmdSetShakeAlertCompletedEventHandler
        Public Event CmdCtrlEquipmentForZFXCompleted As CmdCtrlEquipmentForZFXCompletedEventHandler
        Public Event CmdListenCompleted As CmdListenCompletedEventHandler
        Public Event CmdResetCompleted As CmdResetCompletedEventHandler
        ''' <summary>
        ''' CmdTakePhotoCompleted and CmdAutoTakePhotoCompleted are separate events, and subscribing
        ''' to one does not cover the other.
        ''' </summary>
        Public Event CmdTakePhotoCompleted As CmdTakePhotoCompletedEventHandler
        Public Event CmdPositionCompleted As CmdPositionCompletedEventHandler
        Public Event CmdTransMsgCompleted As CmdTransMsgCompletedEventHandler
        Public Event CmdAutoTakePhotoCompleted As CmdAutoTakePhotoCompletedEventHandler
        Public Event CmdAccAlertCompleted As CmdAccAlertCompletedEventHandler
        Public Event CmdSetLTIntervalCompleted As CmdSetLTIntervalCompletedEventHandler
        Public Event CmdTransModeSelectCompleted As CmdTransModeSelectCompletedEventHandler
        Public Event CmdSetDistanceCompleted As CmdSetDistanceCompletedEventHandler
        Public Event CmdUpdateCompleted As CmdUpdateCompletedEventHandler
        Public Event CmdGuaiDianCompleted As CmdGuaiDianCompletedEventHandler
        Public Event CmdDistanceIntervalCompleted As CmdDistanceIntervalCompletedEventHandler
        Public Event CmdLowSpeedAlertCompleted As CmdLowSpeedAlertCompletedEventHandler
        Public Event CmdStopLongTimeAlertCompleted As CmdStopLongTimeAlertCompletedEventHandler
        ''' <summary>
        ''' CmdSleepCompleted is the last event in the class. A form that attaches handlers to many
        ''' of these events in one place can keep its AddHandler and RemoveHandler statements side
        ''' by side, so that a missing pair is easy to see.
        ''' </summary>
        Public Event CmdSleepCompleted As CmdSleepCompletedEventHandler

    End Class

End Namespace
