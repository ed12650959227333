Imports System

Namespace cn.drarerex.www

    ''' <summary>
    ''' 每个 Web 方法的完成事件委托：MainService 的 XxxCompleted 事件以 XxxCompletedEventHandler 为类型，
    ''' 参数为同名的 XxxCompletedEventArgs。
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCallRecordQueryByPhoneCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCallRecordQueryByPhoneCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiDriverAckRecordQueryByVnoCompletedEventArgs as e; a handler with any other args
    ''' type cannot be attached to this event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiDriverAckRecordQueryByVnoCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiDriverAckRecordQueryByVnoCompletedEventArgs)
    
    ''' <summary>
    ''' Returns nothing, so a TaxiCallUserinfoQueryByPhone handler can pass results on only through
    ''' e or shared state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCallUserinfoQueryByPhoneCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCallUserinfoQueryByPhoneCompletedEventArgs)
    
    ''' <summary>
    ''' Multicast delegate type: every attached handler gets the same sender and
    ''' TaxiCallUserinfoRegisterCompletedEventArgs instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCallUserinfoRegisterCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCallUserinfoRegisterCompletedEventArgs)
    
    ''' <summary>
    ''' sender is typed Object, so reaching the raising object from a TaxiCallUserinfoUpdate handler
    ''' needs a cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCallUserinfoUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCallUserinfoUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' Signature fixed to (Object, SearchVehicleListByRoadRectCompletedEventArgs); handlers must
    ''' match it exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SearchVehicleListByRoadRectCompletedEventHandler(ByVal sender As Object, ByVal e As SearchVehicleListByRoadRectCompletedEventArgs)
    
    ''' <summary>
    ''' Its e type is BatchZenriRenDailyReportSampleImportCompletedEventArgs and nothing else.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub BatchZenriRenDailyReportSampleImportCompletedEventHandler(ByVal sender As Object, ByVal e As BatchZenriRenDailyReportSampleImportCompletedEventArgs)
    
    ''' <summary>
    ''' Distinct from the month and daily import handlers above and below, since each e type
    ''' differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub BatchZenriRenYearReportImportCompletedEventHandler(ByVal sender As Object, ByVal e As BatchZenriRenYearReportImportCompletedEventArgs)
    
    ''' <summary>
    ''' Takes BatchZenriRenMonthReportImportCompletedEventArgs; it cannot be swapped with the year
    ''' or entire report handler types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub BatchZenriRenMonthReportImportCompletedEventHandler(ByVal sender As Object, ByVal e As BatchZenriRenMonthReportImportCompletedEventArgs)
    
    ''' <summary>
    ''' e is BatchZenriRenEntireReportImportCompletedEventArgs; results reach the handler only
    ''' through it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub BatchZenriRenEntireReportImportCompletedEventHandler(ByVal sender As Object, ByVal e As BatchZenriRenEntireReportImportCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for GetTaxiCallRecordByCsnDate completion; attached handlers run in the order
    ''' they were added.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTaxiCallRecordByCsnDateCompletedEventHandler(ByVal sender As Object, ByVal e As GetTaxiCallRecordByCsnDateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DeleteTaxiCallRecordBySnCompletedEventArgs; no return value comes back to the raiser.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteTaxiCallRecordBySnCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteTaxiCallRecordBySnCompletedEventArgs)
    
    ''' <summary>
    ''' The Update variant's own type; a Delete handler cannot subscribe here because e differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateTaxiCallRecordBySnCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateTaxiCallRecordBySnCompletedEventArgs)
    
    ''' <summary>
    ''' e is AddTaxiCallRecordCompletedEventArgs; sender stays untyped Object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddTaxiCallRecordCompletedEventHandler(ByVal sender As Object, ByVal e As AddTaxiCallRecordCompletedEventArgs)
    
    ''' <summary>
    ''' One of four GetTaxiVoiceCallRecordByDate* handler types, each bound to its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTaxiVoiceCallRecordByDateVnoCompletedEventHandler(ByVal sender As Object, ByVal e As GetTaxiVoiceCallRecordByDateVnoCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetTaxiVoiceCallRecordByDateTidCompletedEventArgs; not interchangeable with the Vno
    ''' variant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTaxiVoiceCallRecordByDateTidCompletedEventHandler(ByVal sender As Object, ByVal e As GetTaxiVoiceCallRecordByDateTidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetTaxiVoiceCallRecordByDateCallPhoneCompletedEventArgs as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTaxiVoiceCallRecordByDateCallPhoneCompletedEventHandler(ByVal sender As Object, ByVal e As GetTaxiVoiceCallRecordByDateCallPhoneCompletedEventArgs)
    
    ''' <summary>
    ''' The plain ByDate variant; its e is GetTaxiVoiceCallRecordByDateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTaxiVoiceCallRecordByDateCompletedEventHandler(ByVal sender As Object, ByVal e As GetTaxiVoiceCallRecordByDateCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers get TaxiCompanyInfoSearchListCompletedEventArgs and return nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCompanyInfoSearchListCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCompanyInfoSearchListCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiCompanyInfoQueryCompletedEventArgs; a SearchList handler won't fit here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCompanyInfoQueryCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCompanyInfoQueryCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiCompanyInfoDeleteCompletedEventArgs; every attached handler sees the same
    ''' instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCompanyInfoDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCompanyInfoDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for TaxiCompanyInfoUpdate completion; signature (Object,
    ''' TaxiCompanyInfoUpdateCompletedEventArgs).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCompanyInfoUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCompanyInfoUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiCompanyInfoAddCompletedEventArgs; sender needs a cast to reach the raiser.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCompanyInfoAddCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCompanyInfoAddCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetZenriRenDailyReportCompletedEventArgs as its only data parameter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetZenriRenDailyReportCompletedEventHandler(ByVal sender As Object, ByVal e As GetZenriRenDailyReportCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers receive GetGaoDeTipsinfoCompletedEventArgs; the outcome travels only in e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetGaoDeTipsinfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetGaoDeTipsinfoCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetVehicleListInZonesCompletedEventArgs; handlers must match exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleListInZonesCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleListInZonesCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetCurrentUrlCompletedEventArgs; returns nothing to the caller raising it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetCurrentUrlCompletedEventHandler(ByVal sender As Object, ByVal e As GetCurrentUrlCompletedEventArgs)
    
    ''' <summary>
    ''' Signature (Object, GetRoadTransReportCompletedEventArgs).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetRoadTransReportCompletedEventHandler(ByVal sender As Object, ByVal e As GetRoadTransReportCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers take RoadOrdersSaveCompletedEventArgs; several may be chained on one event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub RoadOrdersSaveCompletedEventHandler(ByVal sender As Object, ByVal e As RoadOrdersSaveCompletedEventArgs)
    
    ''' <summary>
    ''' e is RoadOrdersQueryCompletedEventArgs; a Save handler is a different type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub RoadOrdersQueryCompletedEventHandler(ByVal sender As Object, ByVal e As RoadOrdersQueryCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TangCiInfoQueryCompletedEventArgs as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TangCiInfoQueryCompletedEventHandler(ByVal sender As Object, ByVal e As TangCiInfoQueryCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for TransOrdersEnd completion; e is TransOrdersEndCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TransOrdersEndCompletedEventHandler(ByVal sender As Object, ByVal e As TransOrdersEndCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TransOrdersCancelCompletedEventArgs; not interchangeable with the End handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TransOrdersCancelCompletedEventHandler(ByVal sender As Object, ByVal e As TransOrdersCancelCompletedEventArgs)
    
    ''' <summary>
    ''' e is TransOrdersToOtherCompletedEventArgs; sender is untyped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TransOrdersToOtherCompletedEventHandler(ByVal sender As Object, ByVal e As TransOrdersToOtherCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TangCiInfoDeleteCompletedEventArgs; distinct from the Query and Add types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TangCiInfoDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As TangCiInfoDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' e is TangCiInfoAddCompletedEventArgs; results reach handlers only through it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TangCiInfoAddCompletedEventHandler(ByVal sender As Object, ByVal e As TangCiInfoAddCompletedEventArgs)
    
    ''' <summary>
    ''' Takes RoadOrdersModifyCompletedEventArgs as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub RoadOrdersModifyCompletedEventHandler(ByVal sender As Object, ByVal e As RoadOrdersModifyCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type bound to RoadOrdersDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub RoadOrdersDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As RoadOrdersDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetDriversWorkLogByTidListCompletedEventArgs; returns nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDriversWorkLogByTidListCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriversWorkLogByTidListCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetDriversWorkLogByDriverCompletedEventArgs; not the TidList handler type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDriversWorkLogByDriverCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriversWorkLogByDriverCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TransOrdersQueryByRoadOrdersnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TransOrdersQueryByRoadOrdersnCompletedEventHandler(ByVal sender As Object, ByVal e As TransOrdersQueryByRoadOrdersnCompletedEventArgs)
    
    ''' <summary>
    ''' e is TransOrdersQueryByDateCompletedEventArgs; handlers must match exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TransOrdersQueryByDateCompletedEventHandler(ByVal sender As Object, ByVal e As TransOrdersQueryByDateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TransOrdersQueryByDateRoadCompletedEventArgs; distinct from the ByDate handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TransOrdersQueryByDateRoadCompletedEventHandler(ByVal sender As Object, ByVal e As TransOrdersQueryByDateRoadCompletedEventArgs)
    
    ''' <summary>
    ''' Signature (Object, TransOrdersVehicleStateCompletedEventArgs).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TransOrdersVehicleStateCompletedEventHandler(ByVal sender As Object, ByVal e As TransOrdersVehicleStateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes HistoryRoadinfoByRoadNameCompletedEventArgs as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoByRoadNameCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoByRoadNameCompletedEventArgs)
    
    ''' <summary>
    ''' e is HistoryRoadinfoByDepDestCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoByDepDestCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoByDepDestCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers take HistoryRoadinfoListNoDataCompletedEventArgs and return nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoListNoDataCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoListNoDataCompletedEventArgs)
    
    ''' <summary>
    ''' Takes HistoryRoadinfoBySnCompletedEventArgs; every attached handler gets the same e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoBySnCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoBySnCompletedEventArgs)
    
    ''' <summary>
    ''' e is HistoryRoadinfoDeleteBySnCompletedEventArgs; not the BySn query type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoDeleteBySnCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoDeleteBySnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes HistoryRoadinfoQueryAdviseByDepDesCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoQueryAdviseByDepDesCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoQueryAdviseByDepDesCompletedEventArgs)
    
    ''' <summary>
    ''' e is HistoryRoadinfoQueryAdviseForZenriRenCompletedEventArgs; distinct from the ByDepDes
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoQueryAdviseForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoQueryAdviseForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' Takes HistoryRoadinfoUpdateIsBestCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HistoryRoadinfoUpdateIsBestCompletedEventHandler(ByVal sender As Object, ByVal e As HistoryRoadinfoUpdateIsBestCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for ZipCodeQuery completion; e is ZipCodeQueryCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ZipCodeQueryCompletedEventHandler(ByVal sender As Object, ByVal e As ZipCodeQueryCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UserAdviseAddCompletedEventArgs as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UserAdviseAddCompletedEventHandler(ByVal sender As Object, ByVal e As UserAdviseAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is UserAdviseQueryByUsernameCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UserAdviseQueryByUsernameCompletedEventHandler(ByVal sender As Object, ByVal e As UserAdviseQueryByUsernameCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UserAdviseQueryByDateCompletedEventArgs; the ByUsername handler won't fit.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UserAdviseQueryByDateCompletedEventHandler(ByVal sender As Object, ByVal e As UserAdviseQueryByDateCompletedEventArgs)
    
    ''' <summary>
    ''' Signature (Object, GetPlanetDataExport2ExcelCompletedEventArgs).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPlanetDataExport2ExcelCompletedEventHandler(ByVal sender As Object, ByVal e As GetPlanetDataExport2ExcelCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateDriverCompletedEventArgs; results travel only in e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateDriverCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateDriverCompletedEventArgs)
    
    ''' <summary>
    ''' e is DeleteDriverVehicleCompletedEventArgs; distinct from DeleteDriver below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteDriverVehicleCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteDriverVehicleCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DeleteDriverCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteDriverCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteDriverCompletedEventArgs)
    
    ''' <summary>
    ''' e is AddDriverCompletedEventArgs; sender needs a cast to be used.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddDriverCompletedEventHandler(ByVal sender As Object, ByVal e As AddDriverCompletedEventArgs)
    
    ''' <summary>
    ''' Takes AddDriverWithVehicleForZenriRenCompletedEventArgs; not the AddDriver type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddDriverWithVehicleForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As AddDriverWithVehicleForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' e is UpdateDriverVehicleLinkFromVehicleCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateDriverVehicleLinkFromVehicleCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateDriverVehicleLinkFromVehicleCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateDriverVehicleLinkFromVehicleReginfoCompletedEventArgs; distinct from the
    ''' FromVehicle variant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateDriverVehicleLinkFromVehicleReginfoCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateDriverVehicleLinkFromVehicleReginfoCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers take GetVehicleInfoByVnoLikeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleInfoByVnoLikeCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleInfoByVnoLikeCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetVehicleRegInfoByVnoLikeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleRegInfoByVnoLikeCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleRegInfoByVnoLikeCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetVehicleRegInfoByVnoLikeForZenriRenCompletedEventArgs; not the plain VnoLike type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleRegInfoByVnoLikeForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleRegInfoByVnoLikeForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetVehicleRegInfoByVnoCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleRegInfoByVnoCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleRegInfoByVnoCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetVehicleRegInfoListByCentersnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleRegInfoListByCentersnCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleRegInfoListByCentersnCompletedEventArgs)
    
    ''' <summary>
    ''' Signature (Object, GetAllVehicleRegInfoNoZipPublicCompletedEventArgs).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAllVehicleRegInfoNoZipPublicCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllVehicleRegInfoNoZipPublicCompletedEventArgs)
    
    ''' <summary>
    ''' Takes VehicleRegInfoInsertCompletedEventArgs as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub VehicleRegInfoInsertCompletedEventHandler(ByVal sender As Object, ByVal e As VehicleRegInfoInsertCompletedEventArgs)
    
    ''' <summary>
    ''' e is VehicleRegInfoUpdateCompletedEventArgs; an Insert handler is a different type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub VehicleRegInfoUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As VehicleRegInfoUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes VehicleRegInfoDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub VehicleRegInfoDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As VehicleRegInfoDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type bound to GetAccAlertSetByTerminalidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAccAlertSetByTerminalidCompletedEventHandler(ByVal sender As Object, ByVal e As GetAccAlertSetByTerminalidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes AddFiveDataWithDetailCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddFiveDataWithDetailCompletedEventHandler(ByVal sender As Object, ByVal e As AddFiveDataWithDetailCompletedEventArgs)
    
    ''' <summary>
    ''' e is UpdateFiveDataWithDetailByIDCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateFiveDataWithDetailByIDCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateFiveDataWithDetailByIDCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DeleteFiveDataByIDCompletedEventArgs; returns nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteFiveDataByIDCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteFiveDataByIDCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetFiveDataByIDCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByIDCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetFiveDataBySearchTypeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataBySearchTypeCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataBySearchTypeCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetFiveDataByDocNumDuiChangCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByDocNumDuiChangCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByDocNumDuiChangCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetFiveDataByDocNumProjectCompletedEventArgs; distinct from the DuiChang variant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByDocNumProjectCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByDocNumProjectCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetSignedFailedFiveDataListByOaCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetSignedFailedFiveDataListByOaCompletedEventHandler(ByVal sender As Object, ByVal e As GetSignedFailedFiveDataListByOaCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetFiveDataByDocNumForTrackCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByDocNumForTrackCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByDocNumForTrackCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetLastPlanetDataByTidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetLastPlanetDataByTidCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastPlanetDataByTidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetFiveDataByDocNumCompletedEventArgs; the other DocNum variants each have their own
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByDocNumCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByDocNumCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetFiveDataByProjNameCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByProjNameCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByProjNameCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetFiveDataByTIDCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByTIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByTIDCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetFiveDataByDateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetFiveDataByDateCompletedEventHandler(ByVal sender As Object, ByVal e As GetFiveDataByDateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetDistanceTipsLogByDateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDistanceTipsLogByDateCompletedEventHandler(ByVal sender As Object, ByVal e As GetDistanceTipsLogByDateCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetDistanceTipsLogNoBatchByCsnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDistanceTipsLogNoBatchByCsnCompletedEventHandler(ByVal sender As Object, ByVal e As GetDistanceTipsLogNoBatchByCsnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DistanceTipsRefreshByCsnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DistanceTipsRefreshByCsnCompletedEventHandler(ByVal sender As Object, ByVal e As DistanceTipsRefreshByCsnCompletedEventArgs)
    
    ''' <summary>
    ''' e is DistanceTipsUpdateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DistanceTipsUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As DistanceTipsUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DistanceTipsAddCompletedEventArgs; not interchangeable with Update or Delete.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DistanceTipsAddCompletedEventHandler(ByVal sender As Object, ByVal e As DistanceTipsAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is DistanceTipsDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DistanceTipsDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As DistanceTipsDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetMessagesByTidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetMessagesByTidCompletedEventHandler(ByVal sender As Object, ByVal e As GetMessagesByTidCompletedEventArgs)
    
    ''' <summary>
    ''' e is UpdateGroupingCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateGroupingCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateGroupingCompletedEventArgs)
    
    ''' <summary>
    ''' Takes BatchVehicleRegInfoImportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub BatchVehicleRegInfoImportCompletedEventHandler(ByVal sender As Object, ByVal e As BatchVehicleRegInfoImportCompletedEventArgs)
    
    ''' <summary>
    ''' e is BatchVehicleInfoImportCompletedEventArgs; distinct from the RegInfo import type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub BatchVehicleInfoImportCompletedEventHandler(ByVal sender As Object, ByVal e As BatchVehicleInfoImportCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetDriverWorkLogListCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDriverWorkLogListCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriverWorkLogListCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetLineSettingsCompletedEventArgs; the Point and Zone settings types differ.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetLineSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As GetLineSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetPointSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPointSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As GetPointSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetZoneSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetZoneSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As GetZoneSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' Takes MoveInLineSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveInLineSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveInLineSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' e is MoveInPointSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveInPointSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveInPointSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' Takes MoveInZoneSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveInZoneSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveInZoneSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' e is MoveOutLineSettingsCompletedEventArgs; not the MoveIn type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveOutLineSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveOutLineSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' Takes MoveOutPointSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveOutPointSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveOutPointSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' e is MoveOutZoneSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveOutZoneSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveOutZoneSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' Takes MoveOutLineAllSettingsCompletedEventArgs; distinct from MoveOutLineSettings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveOutLineAllSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveOutLineAllSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' e is MoveOutPointAllSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveOutPointAllSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveOutPointAllSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' Takes MoveOutZoneAllSettingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveOutZoneAllSettingsCompletedEventHandler(ByVal sender As Object, ByVal e As MoveOutZoneAllSettingsCompletedEventArgs)
    
    ''' <summary>
    ''' e is MoveUsersToOtherCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveUsersToOtherCompletedEventHandler(ByVal sender As Object, ByVal e As MoveUsersToOtherCompletedEventArgs)
    
    ''' <summary>
    ''' Takes ExportAllUserinfoInCurrentUserCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ExportAllUserinfoInCurrentUserCompletedEventHandler(ByVal sender As Object, ByVal e As ExportAllUserinfoInCurrentUserCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetAllUnRegisterVehiclesCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAllUnRegisterVehiclesCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUnRegisterVehiclesCompletedEventArgs)
    
    ''' <summary>
    ''' Takes SyncUsersObjectsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SyncUsersObjectsCompletedEventHandler(ByVal sender As Object, ByVal e As SyncUsersObjectsCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataSearchSenderCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataSearchSenderCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataSearchSenderCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataSearchSendAddrCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataSearchSendAddrCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataSearchSendAddrCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataSearchCarrierCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataSearchCarrierCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataSearchCarrierCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataSearchRcvNameProjectCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataSearchRcvNameProjectCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataSearchRcvNameProjectCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataSearchCategoryCodeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataSearchCategoryCodeCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataSearchCategoryCodeCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataDeleteCategoryCodeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataDeleteCategoryCodeCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataDeleteCategoryCodeCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataUpdateCategoryCodeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataUpdateCategoryCodeCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataUpdateCategoryCodeCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataAddCategoryCodeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataAddCategoryCodeCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataAddCategoryCodeCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataContractSearchCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataContractSearchCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataContractSearchCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataContractDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataContractDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataContractDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataContractUpdateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataContractUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataContractUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataContractAddCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataContractAddCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataContractAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataYearReportSearchCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataYearReportSearchCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataYearReportSearchCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataYearReportDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataYearReportDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataYearReportDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataYearReportModifyCompletedEventArgs; the month counterpart below uses Update
    ''' instead.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataYearReportModifyCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataYearReportModifyCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataYearReportAddCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataYearReportAddCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataYearReportAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataMonthReportSearchCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataMonthReportSearchCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataMonthReportSearchCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataMonthReportDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataMonthReportDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataMonthReportDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataMonthReportUpdateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataMonthReportUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataMonthReportUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataMonthReportAddCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataMonthReportAddCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataMonthReportAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is FiveDataDailyReportModifyCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataDailyReportModifyCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataDailyReportModifyCompletedEventArgs)
    
    ''' <summary>
    ''' Takes FiveDataCountReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub FiveDataCountReportCompletedEventHandler(ByVal sender As Object, ByVal e As FiveDataCountReportCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetPlanetDataByFivedatanumCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPlanetDataByFivedatanumCompletedEventHandler(ByVal sender As Object, ByVal e As GetPlanetDataByFivedatanumCompletedEventArgs)
    
    ''' <summary>
    ''' Takes WuLiuStoreQueryByStoreIdCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuStoreQueryByStoreIdCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuStoreQueryByStoreIdCompletedEventArgs)
    
    ''' <summary>
    ''' e is WuLiuStoreQueryByStoreIdLikeCompletedEventArgs; distinct from the exact-id type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuStoreQueryByStoreIdLikeCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuStoreQueryByStoreIdLikeCompletedEventArgs)
    
    ''' <summary>
    ''' Takes WuLiuStoreAddCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuStoreAddCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuStoreAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is WuLiuStoreUpdateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuStoreUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuStoreUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes WuLiuStoreDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuStoreDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuStoreDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' e is WuLiuVendorsQueryByVendorIdCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuVendorsQueryByVendorIdCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuVendorsQueryByVendorIdCompletedEventArgs)
    
    ''' <summary>
    ''' Takes WuLiuVendorsQueryByVendorIdLikeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuVendorsQueryByVendorIdLikeCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuVendorsQueryByVendorIdLikeCompletedEventArgs)
    
    ''' <summary>
    ''' e is WuLiuVendorsAddCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuVendorsAddCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuVendorsAddCompletedEventArgs)
    
    ''' <summary>
    ''' Takes WuLiuVendorsUpdateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuVendorsUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuVendorsUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' e is WuLiuVendorsDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub WuLiuVendorsDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As WuLiuVendorsDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' Takes AddUsersBatchCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddUsersBatchCompletedEventHandler(ByVal sender As Object, ByVal e As AddUsersBatchCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetHighWayInfoCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetHighWayInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetHighWayInfoCompletedEventArgs)
    
    ''' <summary>
    ''' Takes AddSharePointByCenterCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddSharePointByCenterCompletedEventHandler(ByVal sender As Object, ByVal e As AddSharePointByCenterCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetSharePointListByCenterCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetSharePointListByCenterCompletedEventHandler(ByVal sender As Object, ByVal e As GetSharePointListByCenterCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DeleteSharePointListByCenterCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteSharePointListByCenterCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteSharePointListByCenterCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetSharePointListByTerminalidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetSharePointListByTerminalidCompletedEventHandler(ByVal sender As Object, ByVal e As GetSharePointListByTerminalidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetSharePointListByImeiCompletedEventArgs; not interchangeable with the Terminalid
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetSharePointListByImeiCompletedEventHandler(ByVal sender As Object, ByVal e As GetSharePointListByImeiCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetZenriRenOnlineReportListByFiveDataIDCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetZenriRenOnlineReportListByFiveDataIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetZenriRenOnlineReportListByFiveDataIDCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetZenriRenUnXieHuoFDListByOACompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetZenriRenUnXieHuoFDListByOACompletedEventHandler(ByVal sender As Object, ByVal e As GetZenriRenUnXieHuoFDListByOACompletedEventArgs)
    
    ''' <summary>
    ''' e is GetZenriRenUnSignedFDListByOACompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetZenriRenUnSignedFDListByOACompletedEventHandler(ByVal sender As Object, ByVal e As GetZenriRenUnSignedFDListByOACompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetZenriRenSignedResultCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetZenriRenSignedResultCompletedEventHandler(ByVal sender As Object, ByVal e As GetZenriRenSignedResultCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdTaxiRunningInfoReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdTaxiRunningInfoReportCompletedEventHandler(ByVal sender As Object, ByVal e As CmdTaxiRunningInfoReportCompletedEventArgs)
    
    ''' <summary>
    ''' Takes RemoveGroupsFromUserCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub RemoveGroupsFromUserCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveGroupsFromUserCompletedEventArgs)
    
    ''' <summary>
    ''' e is DownloadVoiceDataByUserChannelidCompletedEventArgs; distinct from the ByUserTid type
    ''' below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DownloadVoiceDataByUserChannelidCompletedEventHandler(ByVal sender As Object, ByVal e As DownloadVoiceDataByUserChannelidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DownloadVoiceDataByUserTidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DownloadVoiceDataByUserTidCompletedEventHandler(ByVal sender As Object, ByVal e As DownloadVoiceDataByUserTidCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiAddYuEByTidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiAddYuEByTidCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiAddYuEByTidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiUpdateYueByTidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiUpdateYueByTidCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiUpdateYueByTidCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiQueryYueByUserIdCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryYueByUserIdCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryYueByUserIdCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiQueryJiFeiRecordCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryJiFeiRecordCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryJiFeiRecordCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiQueryAckTotalLogCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryAckTotalLogCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryAckTotalLogCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiQueryAckTotalReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryAckTotalReportCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryAckTotalReportCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiQueryAckSmsCountCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryAckSmsCountCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryAckSmsCountCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiQueryAckSmsListCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryAckSmsListCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryAckSmsListCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiSendSmsLcqxtCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiSendSmsLcqxtCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiSendSmsLcqxtCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiBlackPhoneAddCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiBlackPhoneAddCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiBlackPhoneAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiQueryJiFeiDeleteCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryJiFeiDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryJiFeiDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiBlackPhoneQueryCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiBlackPhoneQueryCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiBlackPhoneQueryCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiCallUserinfoQueryByOpenidCompletedEventArgs; the ByPhone query has its own type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCallUserinfoQueryByOpenidCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCallUserinfoQueryByOpenidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes TaxiCallMsgAddCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiCallMsgAddCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiCallMsgAddCompletedEventArgs)
    
    ''' <summary>
    ''' e is TaxiQueryNearbyCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TaxiQueryNearbyCompletedEventHandler(ByVal sender As Object, ByVal e As TaxiQueryNearbyCompletedEventArgs)
    
    ''' <summary>
    ''' Takes HelloWorldCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    ''' <summary>
    ''' e is LogOutCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LogOutCompletedEventHandler(ByVal sender As Object, ByVal e As LogOutCompletedEventArgs)
    
    ''' <summary>
    ''' Takes SaveWeixinLogoutCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SaveWeixinLogoutCompletedEventHandler(ByVal sender As Object, ByVal e As SaveWeixinLogoutCompletedEventArgs)
    
    ''' <summary>
    ''' e is SaveWeixinLoginCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SaveWeixinLoginCompletedEventHandler(ByVal sender As Object, ByVal e As SaveWeixinLoginCompletedEventArgs)
    
    ''' <summary>
    ''' Takes LoginCompletedEventArgs; DengLu below is a separate type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LoginCompletedEventHandler(ByVal sender As Object, ByVal e As LoginCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetUserinfoByWeixinCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetUserinfoByWeixinCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserinfoByWeixinCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DengLuCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DengLuCompletedEventHandler(ByVal sender As Object, ByVal e As DengLuCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetGroupInfoListByCentersnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetGroupInfoListByCentersnCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupInfoListByCentersnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetGroupInfoListTreeByCentersnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetGroupInfoListTreeByCentersnCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupInfoListTreeByCentersnCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetVehicleListByGroupIDCentersnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleListByGroupIDCentersnCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleListByGroupIDCentersnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetVehicleListByCentersnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleListByCentersnCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleListByCentersnCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetVehicleInfoByTidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleInfoByTidCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleInfoByTidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetVehicleInfoListByUsernameNoZipCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleInfoListByUsernameNoZipCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleInfoListByUsernameNoZipCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetTerminalListNotBindForZenriRenCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTerminalListNotBindForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As GetTerminalListNotBindForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetVehicleListNotBindForZenriRenCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleListNotBindForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleListNotBindForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetVehicleListByUsernameCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetVehicleListByUsernameCompletedEventHandler(ByVal sender As Object, ByVal e As GetVehicleListByUsernameCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetPlanetDataByTerminalidNoZipCompletedEventArgs; distinct from the plain Terminalid
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPlanetDataByTerminalidNoZipCompletedEventHandler(ByVal sender As Object, ByVal e As GetPlanetDataByTerminalidNoZipCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetPlanetDataByTerminalidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPlanetDataByTerminalidCompletedEventHandler(ByVal sender As Object, ByVal e As GetPlanetDataByTerminalidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetPlanetDataByCenterSNVehicleSNCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPlanetDataByCenterSNVehicleSNCompletedEventHandler(ByVal sender As Object, ByVal e As GetPlanetDataByCenterSNVehicleSNCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetPlanetDataWithReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPlanetDataWithReportCompletedEventHandler(ByVal sender As Object, ByVal e As GetPlanetDataWithReportCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetStopPointsReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetStopPointsReportCompletedEventHandler(ByVal sender As Object, ByVal e As GetStopPointsReportCompletedEventArgs)
    
    ''' <summary>
    ''' e is UpdateGroupByCenterSnGroupSnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateGroupByCenterSnGroupSnCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateGroupByCenterSnGroupSnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes AddGroupByCenterSnGroupSnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddGroupByCenterSnGroupSnCompletedEventHandler(ByVal sender As Object, ByVal e As AddGroupByCenterSnGroupSnCompletedEventArgs)
    
    ''' <summary>
    ''' e is DeleteGroupByCenterSnGroupSnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteGroupByCenterSnGroupSnCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteGroupByCenterSnGroupSnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateVehicleByCenterSnVehicleSnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateVehicleByCenterSnVehicleSnCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateVehicleByCenterSnVehicleSnCompletedEventArgs)
    
    ''' <summary>
    ''' e is AddIMEIVehicleByCenterSnForZenriRenCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddIMEIVehicleByCenterSnForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As AddIMEIVehicleByCenterSnForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' Takes AddVehicleByCenterSnVehicleSnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddVehicleByCenterSnVehicleSnCompletedEventHandler(ByVal sender As Object, ByVal e As AddVehicleByCenterSnVehicleSnCompletedEventArgs)
    
    ''' <summary>
    ''' e is AddExistsVehicleByCenterSnVehicleSnCompletedEventArgs; not the AddVehicle type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddExistsVehicleByCenterSnVehicleSnCompletedEventHandler(ByVal sender As Object, ByVal e As AddExistsVehicleByCenterSnVehicleSnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DeleteVehicleByCenterSnVehicleSnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteVehicleByCenterSnVehicleSnCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteVehicleByCenterSnVehicleSnCompletedEventArgs)
    
    ''' <summary>
    ''' e is QueryVehicleByCenterSnVehicleNoCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub QueryVehicleByCenterSnVehicleNoCompletedEventHandler(ByVal sender As Object, ByVal e As QueryVehicleByCenterSnVehicleNoCompletedEventArgs)
    
    ''' <summary>
    ''' Takes QueryVehicleByCenterSnTerminalidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub QueryVehicleByCenterSnTerminalidCompletedEventHandler(ByVal sender As Object, ByVal e As QueryVehicleByCenterSnTerminalidCompletedEventArgs)
    
    ''' <summary>
    ''' e is QueryVehicleByTerminalidForZenriRenCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub QueryVehicleByTerminalidForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As QueryVehicleByTerminalidForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdNormalReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdNormalReportCompletedEventHandler(ByVal sender As Object, ByVal e As CmdNormalReportCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdVehicleDistanceReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVehicleDistanceReportCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVehicleDistanceReportCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdOilReportExtendCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdOilReportExtendCompletedEventHandler(ByVal sender As Object, ByVal e As CmdOilReportExtendCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdOilReportExtendOilCompletedEventArgs; distinct from CmdOilReportExtend.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdOilReportExtendOilCompletedEventHandler(ByVal sender As Object, ByVal e As CmdOilReportExtendOilCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdDailyReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdDailyReportCompletedEventHandler(ByVal sender As Object, ByVal e As CmdDailyReportCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdPhotoReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdPhotoReportCompletedEventHandler(ByVal sender As Object, ByVal e As CmdPhotoReportCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetLastPlanetDataByCenterSNMultiVsnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetLastPlanetDataByCenterSNMultiVsnCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastPlanetDataByCenterSNMultiVsnCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetAllLastPlanetDataByCenterSNCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAllLastPlanetDataByCenterSNCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllLastPlanetDataByCenterSNCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetAllNextLevelSubUsersByCenterSNCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAllNextLevelSubUsersByCenterSNCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllNextLevelSubUsersByCenterSNCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetAllSubObjectByCenterSNCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAllSubObjectByCenterSNCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllSubObjectByCenterSNCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CreateUserByCenterSNCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CreateUserByCenterSNCompletedEventHandler(ByVal sender As Object, ByVal e As CreateUserByCenterSNCompletedEventArgs)
    
    ''' <summary>
    ''' e is ModifyUserByCenterSNCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ModifyUserByCenterSNCompletedEventHandler(ByVal sender As Object, ByVal e As ModifyUserByCenterSNCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DeleteUserByCenterSNCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteUserByCenterSNCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteUserByCenterSNCompletedEventArgs)
    
    ''' <summary>
    ''' e is MoveVehicleFromUserCompletedEventArgs; the ToUser handler differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveVehicleFromUserCompletedEventHandler(ByVal sender As Object, ByVal e As MoveVehicleFromUserCompletedEventArgs)
    
    ''' <summary>
    ''' Takes MoveVehicleToUserCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveVehicleToUserCompletedEventHandler(ByVal sender As Object, ByVal e As MoveVehicleToUserCompletedEventArgs)
    
    ''' <summary>
    ''' e is MoveGroupsToDstGroupCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MoveGroupsToDstGroupCompletedEventHandler(ByVal sender As Object, ByVal e As MoveGroupsToDstGroupCompletedEventArgs)
    
    ''' <summary>
    ''' Takes ChangeUserPwdCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ChangeUserPwdCompletedEventHandler(ByVal sender As Object, ByVal e As ChangeUserPwdCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetAlertLogByTidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAlertLogByTidCompletedEventHandler(ByVal sender As Object, ByVal e As GetAlertLogByTidCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetAlertLogByVnoForZenriRenCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAlertLogByVnoForZenriRenCompletedEventHandler(ByVal sender As Object, ByVal e As GetAlertLogByVnoForZenriRenCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetAlertLogCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAlertLogCompletedEventHandler(ByVal sender As Object, ByVal e As GetAlertLogCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateAlertLogByTidDateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateAlertLogByTidDateCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateAlertLogByTidDateCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetLastestAlertLogCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetLastestAlertLogCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastestAlertLogCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetOprLogCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetOprLogCompletedEventHandler(ByVal sender As Object, ByVal e As GetOprLogCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetMapAdditionalsSingleCompletedEventArgs; not the list variant below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetMapAdditionalsSingleCompletedEventHandler(ByVal sender As Object, ByVal e As GetMapAdditionalsSingleCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetMapAdditionalsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetMapAdditionalsCompletedEventHandler(ByVal sender As Object, ByVal e As GetMapAdditionalsCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetComOilSetByVsnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetComOilSetByVsnCompletedEventHandler(ByVal sender As Object, ByVal e As GetComOilSetByVsnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateComOilSetByVsnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateComOilSetByVsnCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateComOilSetByVsnCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetOilOmSetByVsnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetOilOmSetByVsnCompletedEventHandler(ByVal sender As Object, ByVal e As GetOilOmSetByVsnCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateOilOmSetByVsnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateOilOmSetByVsnCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateOilOmSetByVsnCompletedEventArgs)
    
    ''' <summary>
    ''' e is ImportOilOmSampleCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ImportOilOmSampleCompletedEventHandler(ByVal sender As Object, ByVal e As ImportOilOmSampleCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetOilOmSampleListCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetOilOmSampleListCompletedEventHandler(ByVal sender As Object, ByVal e As GetOilOmSampleListCompletedEventArgs)
    
    ''' <summary>
    ''' e is ImportDriversCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ImportDriversCompletedEventHandler(ByVal sender As Object, ByVal e As ImportDriversCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateOilOmSampleCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateOilOmSampleCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateOilOmSampleCompletedEventArgs)
    
    ''' <summary>
    ''' e is DeleteOilOmSampleCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteOilOmSampleCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteOilOmSampleCompletedEventArgs)
    
    ''' <summary>
    ''' Takes InsertOilOmSampleCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub InsertOilOmSampleCompletedEventHandler(ByVal sender As Object, ByVal e As InsertOilOmSampleCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetUpdateLogCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetUpdateLogCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdateLogCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateMapAddtionalsPointCompletedEventArgs; the Line and Region types differ.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateMapAddtionalsPointCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateMapAddtionalsPointCompletedEventArgs)
    
    ''' <summary>
    ''' e is UpdateMapAddtionalsLineCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateMapAddtionalsLineCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateMapAddtionalsLineCompletedEventArgs)
    
    ''' <summary>
    ''' Takes UpdateMapAddtionalsRegionCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateMapAddtionalsRegionCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateMapAddtionalsRegionCompletedEventArgs)
    
    ''' <summary>
    ''' e is AddMapAddtionalsPointCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddMapAddtionalsPointCompletedEventHandler(ByVal sender As Object, ByVal e As AddMapAddtionalsPointCompletedEventArgs)
    
    ''' <summary>
    ''' Takes AddMapAddtionalsLineCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddMapAddtionalsLineCompletedEventHandler(ByVal sender As Object, ByVal e As AddMapAddtionalsLineCompletedEventArgs)
    
    ''' <summary>
    ''' e is AddMapAddtionalsRegionCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AddMapAddtionalsRegionCompletedEventHandler(ByVal sender As Object, ByVal e As AddMapAddtionalsRegionCompletedEventArgs)
    
    ''' <summary>
    ''' Takes DeleteMapAddtionalsPointCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteMapAddtionalsPointCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteMapAddtionalsPointCompletedEventArgs)
    
    ''' <summary>
    ''' e is DeleteMapAddtionalsLineCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteMapAddtionalsLineCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteMapAddtionalsLineCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetAndroidUpdateFileCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAndroidUpdateFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetAndroidUpdateFileCompletedEventArgs)
    
    ''' <summary>
    ''' e is DeleteMapAddtionalsRegionCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DeleteMapAddtionalsRegionCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteMapAddtionalsRegionCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetOnlineVehicleReportByCentersnCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetOnlineVehicleReportByCentersnCompletedEventHandler(ByVal sender As Object, ByVal e As GetOnlineVehicleReportByCentersnCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetWorkStateReportCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetWorkStateReportCompletedEventHandler(ByVal sender As Object, ByVal e As GetWorkStateReportCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetOfflineVehicleReportByCentersnCompletedEventArgs; distinct from the Online report
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetOfflineVehicleReportByCentersnCompletedEventHandler(ByVal sender As Object, ByVal e As GetOfflineVehicleReportByCentersnCompletedEventArgs)
    
    ''' <summary>
    ''' e is ConvertIp2CoorCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ConvertIp2CoorCompletedEventHandler(ByVal sender As Object, ByVal e As ConvertIp2CoorCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdQueryCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdQueryCompletedEventHandler(ByVal sender As Object, ByVal e As CmdQueryCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdCutCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdCutCompletedEventHandler(ByVal sender As Object, ByVal e As CmdCutCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdOverSpeedCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdOverSpeedCompletedEventHandler(ByVal sender As Object, ByVal e As CmdOverSpeedCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdTimeIntervalCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdTimeIntervalCompletedEventHandler(ByVal sender As Object, ByVal e As CmdTimeIntervalCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdSendMsgCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdSendMsgCompletedEventHandler(ByVal sender As Object, ByVal e As CmdSendMsgCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdModifyIdCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdModifyIdCompletedEventHandler(ByVal sender As Object, ByVal e As CmdModifyIdCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdModifyIpCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdModifyIpCompletedEventHandler(ByVal sender As Object, ByVal e As CmdModifyIpCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdVoiceQueryParaCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVoiceQueryParaCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVoiceQueryParaCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdVoiceModifyServerCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVoiceModifyServerCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVoiceModifyServerCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdVoiceModifyListenChannelCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVoiceModifyListenChannelCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVoiceModifyListenChannelCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdVoiceModifyLockStatusCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVoiceModifyLockStatusCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVoiceModifyLockStatusCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdVoiceMoidfySpkChannelCompletedEventArgs, spelled as the name stands.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVoiceMoidfySpkChannelCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVoiceMoidfySpkChannelCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdVoiceAdvCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVoiceAdvCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVoiceAdvCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdVoiceOpenCloseCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdVoiceOpenCloseCompletedEventHandler(ByVal sender As Object, ByVal e As CmdVoiceOpenCloseCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdCancelAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdCancelAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdCancelAlertCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdSetShakeAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdSetShakeAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdSetShakeAlertCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdCtrlEquipmentForZFXCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdCtrlEquipmentForZFXCompletedEventHandler(ByVal sender As Object, ByVal e As CmdCtrlEquipmentForZFXCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdListenCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdListenCompletedEventHandler(ByVal sender As Object, ByVal e As CmdListenCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdResetCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdResetCompletedEventHandler(ByVal sender As Object, ByVal e As CmdResetCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdTakePhotoCompletedEventArgs; CmdAutoTakePhoto has its own type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdTakePhotoCompletedEventHandler(ByVal sender As Object, ByVal e As CmdTakePhotoCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdPositionCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdPositionCompletedEventHandler(ByVal sender As Object, ByVal e As CmdPositionCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdTransMsgCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdTransMsgCompletedEventHandler(ByVal sender As Object, ByVal e As CmdTransMsgCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdAutoTakePhotoCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdAutoTakePhotoCompletedEventHandler(ByVal sender As Object, ByVal e As CmdAutoTakePhotoCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdAccAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdAccAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdAccAlertCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdSetLTIntervalCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdSetLTIntervalCompletedEventHandler(ByVal sender As Object, ByVal e As CmdSetLTIntervalCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdTransModeSelectCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdTransModeSelectCompletedEventHandler(ByVal sender As Object, ByVal e As CmdTransModeSelectCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdSetDistanceCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdSetDistanceCompletedEventHandler(ByVal sender As Object, ByVal e As CmdSetDistanceCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdUpdateCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As CmdUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdGuaiDianCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdGuaiDianCompletedEventHandler(ByVal sender As Object, ByVal e As CmdGuaiDianCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdDistanceIntervalCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdDistanceIntervalCompletedEventHandler(ByVal sender As Object, ByVal e As CmdDistanceIntervalCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdLowSpeedAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdLowSpeedAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdLowSpeedAlertCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdStopLongTimeAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdStopLongTimeAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdStopLongTimeAlertCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdSleepCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdSleepCompletedEventHandler(ByVal sender As Object, ByVal e As CmdSleepCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdDriveLongTimeAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdDriveLongTimeAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdDriveLongTimeAlertCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdWeiYiAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdWeiYiAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdWeiYiAlertCompletedEventArgs)
    
    ''' <summary>
    ''' e is CmdCompressModeCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdCompressModeCompletedEventHandler(ByVal sender As Object, ByVal e As CmdCompressModeCompletedEventArgs)
    
    ''' <summary>
    ''' Takes CmdSealAlertCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CmdSealAlertCompletedEventHandler(ByVal sender As Object, ByVal e As CmdSealAlertCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetLastWebCommansCompletedEventArgs, spelled as the name stands.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetLastWebCommansCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastWebCommansCompletedEventArgs)
    
    ''' <summary>
    ''' Takes GetDriverListFromVehicleReginfoCompletedEventArgs; distinct from the FromVehicle type
    ''' below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDriverListFromVehicleReginfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriverListFromVehicleReginfoCompletedEventArgs)
    
    ''' <summary>
    ''' e is GetDriverListFromVehicleCompletedEventArgs; as with every delegate here, a handler must
    ''' match (Object, this exact args type) to attach.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDriverListFromVehicleCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriverListFromVehicleCompletedEventArgs)
    
End Namespace
