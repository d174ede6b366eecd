Option Strict On
Option Explicit On


Imports TORDALOR.Web.UI.Pages
Namespace Global.Resources
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Public Class Resource

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources.Resource", GetType(Resource).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property AdminMainMenu() As String
            Get
                Return ResourceManager.GetString("AdminMainMenu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdminSubMenu1() As String
            Get
                Return ResourceManager.GetString("AdminSubMenu1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdminSubMenu2() As String
            Get
                Return ResourceManager.GetString("AdminSubMenu2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdminSubMenu3() As String
            Get
                Return ResourceManager.GetString("AdminSubMenu3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdminSubMenu4() As String
            Get
                Return ResourceManager.GetString("AdminSubMenu4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdminSubMenuLDAP() As String
            Get
                Return ResourceManager.GetString("AdminSubMenuLDAP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdminSubMenuPrinter() As String
            Get
                Return ResourceManager.GetString("AdminSubMenuPrinter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdminTitle() As String
            Get
                Return ResourceManager.GetString("AdminTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllInJapanese() As String
            Get
                Return ResourceManager.GetString("AllInJapanese", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApproverMainMenu() As String
            Get
                Return ResourceManager.GetString("ApproverMainMenu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApproverSubMenu1() As String
            Get
                Return ResourceManager.GetString("ApproverSubMenu1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApproverSubMenu2() As String
            Get
                Return ResourceManager.GetString("ApproverSubMenu2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApproverTitle() As String
            Get
                Return ResourceManager.GetString("ApproverTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ASURelativePath() As String
            Get
                Return ResourceManager.GetString("ASURelativePath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ASUVersionFileName() As String
            Get
                Return ResourceManager.GetString("ASUVersionFileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeChangeJapan() As String
            Get
                Return ResourceManager.GetString("BeforeChangeJapan", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property chrAscMark() As String
            Get
                Return ResourceManager.GetString("chrAscMark", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property chrDescMark() As String
            Get
                Return ResourceManager.GetString("chrDescMark", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColorValueColor() As String
            Get
                Return ResourceManager.GetString("ColorValueColor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColorValueMonochrome() As String
            Get
                Return ResourceManager.GetString("ColorValueMonochrome", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommonTitle() As String
            Get
                Return ResourceManager.GetString("CommonTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigFileName() As String
            Get
                Return ResourceManager.GetString("ConfigFileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentPrintRequestJobID() As String
            Get
                Return ResourceManager.GetString("ContentPrintRequestJobID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayNumberDropDowAll() As String
            Get
                Return ResourceManager.GetString("DisplayNumberDropDowAll", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayNumberDropDownEvery() As String
            Get
                Return ResourceManager.GetString("DisplayNumberDropDownEvery", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplexLongEdge() As String
            Get
                Return ResourceManager.GetString("DuplexLongEdge", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplexShortEdge() As String
            Get
                Return ResourceManager.GetString("DuplexShortEdge", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplexSimplex() As String
            Get
                Return ResourceManager.GetString("DuplexSimplex", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR01() As String
            Get
                Return ResourceManager.GetString("ERROR01", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR02() As String
            Get
                Return ResourceManager.GetString("ERROR02", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR03() As String
            Get
                Return ResourceManager.GetString("ERROR03", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR04() As String
            Get
                Return ResourceManager.GetString("ERROR04", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR05() As String
            Get
                Return ResourceManager.GetString("ERROR05", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR06() As String
            Get
                Return ResourceManager.GetString("ERROR06", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR07() As String
            Get
                Return ResourceManager.GetString("ERROR07", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR08() As String
            Get
                Return ResourceManager.GetString("ERROR08", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR09() As String
            Get
                Return ResourceManager.GetString("ERROR09", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR10() As String
            Get
                Return ResourceManager.GetString("ERROR10", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ERROR11() As String
            Get
                Return ResourceManager.GetString("ERROR11", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5001() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5001", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5002() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5002", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5003() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5003", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5004() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5004", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5101() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5101", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5102() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5102", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5103() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5103", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5201() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5201", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5202() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5202", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5203() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5203", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5204() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5204", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5205() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5205", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5206() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5206", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5207() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5207", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5208() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5208", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5209() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5209", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5210() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5210", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5211() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5211", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogMessage5212() As String
            Get
                Return ResourceManager.GetString("EventLogMessage5212", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FridayInJp() As String
            Get
                Return ResourceManager.GetString("FridayInJp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FromInJapanese() As String
            Get
                Return ResourceManager.GetString("FromInJapanese", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HeaderText() As String
            Get
                Return ResourceManager.GetString("HeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallTypeKeyName() As String
            Get
                Return ResourceManager.GetString("InstallTypeKeyName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntervalDay() As String
            Get
                Return ResourceManager.GetString("IntervalDay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntervalMonth() As String
            Get
                Return ResourceManager.GetString("IntervalMonth", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntervalWeek() As String
            Get
                Return ResourceManager.GetString("IntervalWeek", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IntervalYear() As String
            Get
                Return ResourceManager.GetString("IntervalYear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ISecAdmin() As String
            Get
                Return ResourceManager.GetString("ISecAdmin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LblHomepage() As String
            Get
                Return ResourceManager.GetString("LblHomepage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPAuthenMethodSASL() As String
            Get
                Return ResourceManager.GetString("LDAPAuthenMethodSASL", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPAuthenMethodSimple() As String
            Get
                Return ResourceManager.GetString("LDAPAuthenMethodSimple", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPAuthenMethodSSL() As String
            Get
                Return ResourceManager.GetString("LDAPAuthenMethodSSL", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPAuthenMethodTLS() As String
            Get
                Return ResourceManager.GetString("LDAPAuthenMethodTLS", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LimitationConfigFileName() As String
            Get
                Return ResourceManager.GetString("LimitationConfigFileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LimitationMode() As String
            Get
                Return ResourceManager.GetString("LimitationMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LimitationModeLabel() As String
            Get
                Return ResourceManager.GetString("LimitationModeLabel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkLDAPSettings() As String
            Get
                Return ResourceManager.GetString("LinkLDAPSettings", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkManagePrinter() As String
            Get
                Return ResourceManager.GetString("LinkManagePrinter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalLog() As String
            Get
                Return ResourceManager.GetString("LocalLog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggingMode() As String
            Get
                Return ResourceManager.GetString("LoggingMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggingModeLabel() As String
            Get
                Return ResourceManager.GetString("LoggingModeLabel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MaxMinuteInYear() As String
            Get
                Return ResourceManager.GetString("MaxMinuteInYear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MondayInJp() As String
            Get
                Return ResourceManager.GetString("MondayInJp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateAdminCUIC() As String
            Get
                Return ResourceManager.GetString("NavigateAdminCUIC", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateAdminCUIT() As String
            Get
                Return ResourceManager.GetString("NavigateAdminCUIT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateAdminT() As String
            Get
                Return ResourceManager.GetString("NavigateAdminT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateAppCUIC() As String
            Get
                Return ResourceManager.GetString("NavigateAppCUIC", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateAppCUIT() As String
            Get
                Return ResourceManager.GetString("NavigateAppCUIT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateAppT() As String
            Get
                Return ResourceManager.GetString("NavigateAppT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateCEST() As String
            Get
                Return ResourceManager.GetString("NavigateCEST", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateCPR() As String
            Get
                Return ResourceManager.GetString("NavigateCPR", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateDPLT() As String
            Get
                Return ResourceManager.GetString("NavigateDPLT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateDSPL() As String
            Get
                Return ResourceManager.GetString("NavigateDSPL", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateDSPT() As String
            Get
                Return ResourceManager.GetString("NavigateDSPT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateMUT() As String
            Get
                Return ResourceManager.GetString("NavigateMUT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateUCUIT() As String
            Get
                Return ResourceManager.GetString("NavigateUCUIT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigateUT() As String
            Get
                Return ResourceManager.GetString("NavigateUT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLocalLog() As String
            Get
                Return ResourceManager.GetString("NoLocalLog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRecord() As String
            Get
                Return ResourceManager.GetString("NoRecord", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValue() As String
            Get
                Return ResourceManager.GetString("NoValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathOfChangeUserInfoComp() As String
            Get
                Return ResourceManager.GetString("PathOfChangeUserInfoComp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathOfChangeUserInfoTop() As String
            Get
                Return ResourceManager.GetString("PathOfChangeUserInfoTop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathOfContentPrintRequest() As String
            Get
                Return ResourceManager.GetString("PathOfContentPrintRequest", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathOfDisplayPrintStateList() As String
            Get
                Return ResourceManager.GetString("PathOfDisplayPrintStateList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PathOfDisplayPrintStateTop() As String
            Get
                Return ResourceManager.GetString("PathOfDisplayPrintStateTop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RandomNumber() As String
            Get
                Return ResourceManager.GetString("RandomNumber", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunModeKeyName() As String
            Get
                Return ResourceManager.GetString("RunModeKeyName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaturdayInJp() As String
            Get
                Return ResourceManager.GetString("SaturdayInJp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionApproverSerialNo() As String
            Get
                Return ResourceManager.GetString("SessionApproverSerialNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionConnectionStatus() As String
            Get
                Return ResourceManager.GetString("SessionConnectionStatus", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionEventIDs() As String
            Get
                Return ResourceManager.GetString("SessionEventIDs", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionFromDate() As String
            Get
                Return ResourceManager.GetString("SessionFromDate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionFromDateDel() As String
            Get
                Return ResourceManager.GetString("SessionFromDateDel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionGroups() As String
            Get
                Return ResourceManager.GetString("SessionGroups", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionLimitationResetDate() As String
            Get
                Return ResourceManager.GetString("SessionLimitationResetDate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionLimitationResetTime() As String
            Get
                Return ResourceManager.GetString("SessionLimitationResetTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionLimitationResetType() As String
            Get
                Return ResourceManager.GetString("SessionLimitationResetType", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionLogout() As String
            Get
                Return ResourceManager.GetString("SessionLogout", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLDAPAuthenMethod() As String
            Get
                Return ResourceManager.GetString("SessionNewLDAPAuthenMethod", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLDAPBaseDN() As String
            Get
                Return ResourceManager.GetString("SessionNewLDAPBaseDN", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLDAPHostname() As String
            Get
                Return ResourceManager.GetString("SessionNewLDAPHostname", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLDAPPortNumber() As String
            Get
                Return ResourceManager.GetString("SessionNewLDAPPortNumber", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLimitationEnabled() As String
            Get
                Return ResourceManager.GetString("SessionNewLimitationEnabled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLimitationResetDate1() As String
            Get
                Return ResourceManager.GetString("SessionNewLimitationResetDate1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLimitationResetDateTime() As String
            Get
                Return ResourceManager.GetString("SessionNewLimitationResetDateTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLimitationResetInterval() As String
            Get
                Return ResourceManager.GetString("SessionNewLimitationResetInterval", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLimitationResetTime() As String
            Get
                Return ResourceManager.GetString("SessionNewLimitationResetTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewLimitationResetType() As String
            Get
                Return ResourceManager.GetString("SessionNewLimitationResetType", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionNewProtocolVersion() As String
            Get
                Return ResourceManager.GetString("SessionNewProtocolVersion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionOldPassword() As String
            Get
                Return ResourceManager.GetString("SessionOldPassword", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionPageSize() As String
            Get
                Return ResourceManager.GetString("SessionPageSize", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionPageTypeID() As String
            Get
                Return ResourceManager.GetString("SessionPageTypeID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionPID() As String
            Get
                Return ResourceManager.GetString("SessionPID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionRoleName() As String
            Get
                Return ResourceManager.GetString("SessionRoleName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSearchWords() As String
            Get
                Return ResourceManager.GetString("SessionSearchWords", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSelectedSerialNo() As String
            Get
                Return ResourceManager.GetString("SessionSelectedSerialNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSerialNoName() As String
            Get
                Return ResourceManager.GetString("SessionSerialNoName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSortAD() As String
            Get
                Return ResourceManager.GetString("SessionSortAD", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSortAD1() As String
            Get
                Return ResourceManager.GetString("SessionSortAD1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSortAD2() As String
            Get
                Return ResourceManager.GetString("SessionSortAD2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSortAD3() As String
            Get
                Return ResourceManager.GetString("SessionSortAD3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionSortBy() As String
            Get
                Return ResourceManager.GetString("SessionSortBy", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionStatus() As String
            Get
                Return ResourceManager.GetString("SessionStatus", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionTimeOutName() As String
            Get
                Return ResourceManager.GetString("SessionTimeOutName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionToDate() As String
            Get
                Return ResourceManager.GetString("SessionToDate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionToDateDel() As String
            Get
                Return ResourceManager.GetString("SessionToDateDel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionUserNameName() As String
            Get
                Return ResourceManager.GetString("SessionUserNameName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionWebContactName() As String
            Get
                Return ResourceManager.GetString("SessionWebContactName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionWebNewContact() As String
            Get
                Return ResourceManager.GetString("SessionWebNewContact", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionWebNewTimeOut() As String
            Get
                Return ResourceManager.GetString("SessionWebNewTimeOut", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionWebOldTimeOut() As String
            Get
                Return ResourceManager.GetString("SessionWebOldTimeOut", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SundayInJp() As String
            Get
                Return ResourceManager.GetString("SundayInJp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThursdayInJp() As String
            Get
                Return ResourceManager.GetString("ThursdayInJp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToInJapanese() As String
            Get
                Return ResourceManager.GetString("ToInJapanese", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TotalInJapanese() As String
            Get
                Return ResourceManager.GetString("TotalInJapanese", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TuesdayInJp() As String
            Get
                Return ResourceManager.GetString("TuesdayInJp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnknownUserName() As String
            Get
                Return ResourceManager.GetString("UnknownUserName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserMainMenu() As String
            Get
                Return ResourceManager.GetString("UserMainMenu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserSubMenu1() As String
            Get
                Return ResourceManager.GetString("UserSubMenu1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserSubMenu2() As String
            Get
                Return ResourceManager.GetString("UserSubMenu2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserTitle() As String
            Get
                Return ResourceManager.GetString("UserTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UUSFileName() As String
            Get
                Return ResourceManager.GetString("UUSFileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UUSRelativePath() As String
            Get
                Return ResourceManager.GetString("UUSRelativePath", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UUSVersionFileName() As String
            Get
                Return ResourceManager.GetString("UUSVersionFileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WARNING01() As String
            Get
                Return ResourceManager.GetString("WARNING01", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WebName() As String
            Get
                Return ResourceManager.GetString("WebName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WednesdayInJp() As String
            Get
                Return ResourceManager.GetString("WednesdayInJp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WMPFileName() As String
            Get
                Return ResourceManager.GetString("WMPFileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YesValue() As String
            Get
                Return ResourceManager.GetString("YesValue", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
