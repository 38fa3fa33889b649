namespace cyvoDex.brasatia {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="Service1Soap", Namespace="http://tempuri.org/")]
    public partial class Service1 : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private System.Threading.SendOrPostCallback isValidUserDvatCallback;
        
        private System.Threading.SendOrPostCallback newIsValidUserCallback;
        
        private System.Threading.SendOrPostCallback getEventCalanderCallback;
        
        private System.Threading.SendOrPostCallback getEventMasterCallback;
        
        private AuthHeader authHeader;
        
        private System.Threading.SendOrPostCallback ActivateSMSServiceDealerCallback;
        
        private System.Threading.SendOrPostCallback test11Callback;
        
        private System.Threading.SendOrPostCallback setDNDSMSServiceCallback;
        
        private System.Threading.SendOrPostCallback removeDNDSMSServiceCallback;
        
        private System.Threading.SendOrPostCallback getAllDNDActivatedCompanyCallback;
        
        private System.Threading.SendOrPostCallback CheckLastRegistrationCallback;
        
        private System.Threading.SendOrPostCallback CheckCDKeyCallback;
        
        private System.Threading.SendOrPostCallback testSMSCallback;
        
        private System.Threading.SendOrPostCallback getDomainDetailCallback;
        
        private System.Threading.SendOrPostCallback getManCallback;
        
        private System.Threading.SendOrPostCallback getManNewCallback;
        
        private System.Threading.SendOrPostCallback getSMSSenderNameCallback;
        
        private System.Threading.SendOrPostCallback setSMSSenderNameCallback;
        
        private System.Threading.SendOrPostCallback DeleteSMSSenderNameCallback;
        
        private System.Threading.SendOrPostCallback getPayrollActivationDateCallback;
        
        private System.Threading.SendOrPostCallback getPayrollActiveModuleCallback;
        
        private System.Threading.SendOrPostCallback getHeaderByIDCallback;
        
        private System.Threading.SendOrPostCallback getCustomerIDCallback;
        
        private System.Threading.SendOrPostCallback VerifyADPCallback;
        
        private System.Threading.SendOrPostCallback GetGSTReturnDueDateCallback;
        
        private System.Threading.SendOrPostCallback GetActiveYearCallback;
        
        private System.Threading.SendOrPostCallback ChangeCDKeyGSTCallback;
        
        private System.Threading.SendOrPostCallback CalculateTaxCallback;
        
        private System.Threading.SendOrPostCallback HelloWorldCallback;
        
        private System.Threading.SendOrPostCallback GetPublicIPCallback;
        
        private System.Threading.SendOrPostCallback GetPublicPortCallback;
        
        private System.Threading.SendOrPostCallback UpdatePublicIPCallback;
        
        private System.Threading.SendOrPostCallback CHKSTCallback;
        
        private System.Threading.SendOrPostCallback GetOGCallback;
        
        private System.Threading.SendOrPostCallback CheckCDKeyGSTCallback;
        
        private System.Threading.SendOrPostCallback SendMailwithAttachmentCallback;
        
        private System.Threading.SendOrPostCallback BindPatchProductMasterCallback;
        
        private System.Threading.SendOrPostCallback SendMailCallback;
        
        private System.Threading.SendOrPostCallback UpdateSetupDownloadRequestCallback;
        
        private System.Threading.SendOrPostCallback SaveDetailExtCallback;
        
        private System.Threading.SendOrPostCallback SaveDetailCallback;
        
        private System.Threading.SendOrPostCallback CheckDCallback;
        
        private System.Threading.SendOrPostCallback CreateSetupDownloadRequestCallback;
        
        private System.Threading.SendOrPostCallback CheckRequestCallback;
        
        private System.Threading.SendOrPostCallback GetSrvDateCallback;
        
        private System.Threading.SendOrPostCallback CheckLicPeriodCallback;
        
        private System.Threading.SendOrPostCallback CheckModuleCallback;
        
        private System.Threading.SendOrPostCallback CheckSrvNewCallback;
        
        private System.Threading.SendOrPostCallback CheckvalidityForTDCallback;
        
        private System.Threading.SendOrPostCallback updatevalidityForTDCallback;
        
        private System.Threading.SendOrPostCallback CheckvalidityCallback;
        
        private System.Threading.SendOrPostCallback CheckSrvCallback;
        
        private System.Threading.SendOrPostCallback CheckSrvGenCallback;
        
        private System.Threading.SendOrPostCallback GetPayDetailCallback;
        
        private System.Threading.SendOrPostCallback GetPayDetailWebCallback;
        
        private System.Threading.SendOrPostCallback GetSigCallback;
        
        private System.Threading.SendOrPostCallback GetSigFromByteCallback;
        
        private System.Threading.SendOrPostCallback GetCusIDCallback;
        
        private System.Threading.SendOrPostCallback ActivateFinSysLicCallback;
        
        private System.Threading.SendOrPostCallback CheckFinSysDSCStatusCallback;
        
        private System.Threading.SendOrPostCallback CheckFinSysLicCallback;
        
        private System.Threading.SendOrPostCallback GetServerCallback;
        
        private System.Threading.SendOrPostCallback SendAllMailCallback;
        
        private System.Threading.SendOrPostCallback SendAllMailWithTableCallback;
        
        private System.Threading.SendOrPostCallback AddAllMailsCallback;
        
        private System.Threading.SendOrPostCallback GetClientCallback;
        
        private System.Threading.SendOrPostCallback InsertbVATFeedBackCallback;
        
        private System.Threading.SendOrPostCallback InsertDemoFeedbackCallback;
        
        private System.Threading.SendOrPostCallback GetBalanceSMSCallback;
        
        private System.Threading.SendOrPostCallback NewGetBalanceSMSCallback;
        
        private System.Threading.SendOrPostCallback SendBulkSMSWithoutDeleteCallback;
        
        private System.Threading.SendOrPostCallback SendBulkSMSWithoutDeletenewCallback;
        
        private System.Threading.SendOrPostCallback ActivateSenderIDCallback;
        
        private System.Threading.SendOrPostCallback onSendBulkSMSCompleted;
        
        private System.Threading.SendOrPostCallback onSendPendingSMSNewCompleted;
        
        private System.Threading.SendOrPostCallback onSendPendingSMSCompleted;
        
        private System.Threading.SendOrPostCallback onGetPendingSMSCompleted;
        
        private System.Threading.SendOrPostCallback onNewGetPendingSMSCompleted;
        
        private System.Threading.SendOrPostCallback onUpdateSMSCreditCompleted;
        
        private System.Threading.SendOrPostCallback onGetReportDateWiseCompleted;
        
        private System.Threading.SendOrPostCallback onGetReportDateWise1Completed;
        
        private System.Threading.SendOrPostCallback onGetReportMobileNumberwiseCompleted;
        
        private System.Threading.SendOrPostCallback onGetReportMobileNumberwise1Completed;
        
        private System.Threading.SendOrPostCallback onGetReportTextwiseCompleted;
        
        private System.Threading.SendOrPostCallback onGetReportTextwise1Completed;
        
        private System.Threading.SendOrPostCallback onGetReportNameWiseCompleted;
        
        private System.Threading.SendOrPostCallback onGetReportNameWise1Completed;
        
        private System.Threading.SendOrPostCallback onIsValidUserCompleted;
        
        private bool urlConfigured;
        
        private IsValidUserDVATCompletedEventHandler isValidUserDVATHandler;
        
        private NewIsValidUserCompletedEventHandler newIsValidUserCompletedHandler;
        
        private getEventCalanderCompletedEventHandler eventCalanderHandler;
        
        private getEventMasterCompletedEventHandler eventMasterHandler;
        
        private ActivateSMSServiceDealerCompletedEventHandler activateSmsDealerHandler;
        
        private test11CompletedEventHandler test11Handler;
        
        private setDNDSMSServiceCompletedEventHandler setDndSmsServiceHandler;
        
        private removeDNDSMSServiceCompletedEventHandler removeDndSmsServiceHandler;
        
        private getAllDNDActivatedCompanyCompletedEventHandler allDndActivatedCompanyHandler;
        
        private CheckLastRegistrationCompletedEventHandler checkLastRegistrationHandler;
        
        private CheckCDKeyCompletedEventHandler checkCdKeyHandler;
        
        private testSMSCompletedEventHandler testSmsHandler;
        
        private getDomainDetailCompletedEventHandler domainDetailHandler;
        
        private getManCompletedEventHandler getManCompletedHandler;
        
        private getManNewCompletedEventHandler getManNewCompletedHandler;
        
        private getSMSSenderNameCompletedEventHandler getSmsSenderNameCompletedHandler;
        
        private setSMSSenderNameCompletedEventHandler setSmsSenderNameCompletedHandler;
        
        private DeleteSMSSenderNameCompletedEventHandler deleteSmsSenderNameCompletedHandler;
        
        private getPayrollActivationDateCompletedEventHandler getPayrollActivationDateCompletedHandler;
        
        private getPayrollActiveModuleCompletedEventHandler getPayrollActiveModuleCompletedHandler;
        
        private getHeaderByIDCompletedEventHandler getHeaderByIdCompletedHandler;
        
        private getCustomerIDCompletedEventHandler customerIdHandler;
        
        private VerifyADPCompletedEventHandler VerifyADPCompletedHandler;
        
        private GetGSTReturnDueDateCompletedEventHandler GetGSTReturnDueDateCompletedHandler;
        
        private GetActiveYearCompletedEventHandler GetActiveYearCompletedHandler;
        
        private ChangeCDKeyGSTCompletedEventHandler ChangeCDKeyGSTCompletedHandler;
        
        private CalculateTaxCompletedEventHandler CalculateTaxCompletedHandler;
        
        private HelloWorldCompletedEventHandler HelloWorldCompletedHandler;
        
        private GetPublicIPCompletedEventHandler GetPublicIPCompletedHandler;
        
        private GetPublicPortCompletedEventHandler GetPublicPortCompletedHandler;
        
        private UpdatePublicIPCompletedEventHandler UpdatePublicIPCompletedHandler;
        
        private CHKSTCompletedEventHandler CHKSTCompletedHandler;
        
        private GetOGCompletedEventHandler GetOGCompletedHandler;
        
        private CheckCDKeyGSTCompletedEventHandler CheckCDKeyGSTCompletedHandler;
        
        private SendMailwithAttachmentCompletedEventHandler SendMailwithAttachmentCompletedHandler;
        
        private BindPatchProductMasterCompletedEventHandler BindPatchProductMasterCompletedHandler;
        
        private SendMailCompletedEventHandler SendMailCompletedHandler;
        
        private UpdateSetupDownloadRequestCompletedEventHandler updateSetupDownloadRequestCompletedHandler;
        
        private SaveDetailExtCompletedEventHandler saveDetailExtCompletedHandler;
        
        private SaveDetailCompletedEventHandler saveDetailCompletedHandler;
        
        private CheckDCompletedEventHandler checkDHandler;
        
        private CreateSetupDownloadRequestCompletedEventHandler createSetupDownloadRequestHandler;
        
        private CheckRequestCompletedEventHandler checkRequestHandler;
        
        private GetSrvDateCompletedEventHandler getSrvDateHandler;
        
        private CheckLicPeriodCompletedEventHandler checkLicPeriodHandler;
        
        private CheckModuleCompletedEventHandler checkModuleHandler;
        
        private CheckSrvNewCompletedEventHandler checkSrvNewHandler;
        
        private CheckvalidityForTDCompletedEventHandler checkValidityForTDHandler;
        
        private updatevalidityForTDCompletedEventHandler updateValidityForTDHandler;
        
        private CheckvalidityCompletedEventHandler checkValidityHandler;
        
        private CheckSrvCompletedEventHandler checkSrvHandler;
        
        private CheckSrvGenCompletedEventHandler checkSrvGenHandler;
        
        private GetPayDetailCompletedEventHandler getPayDetailHandler;
        
        private GetPayDetailWebCompletedEventHandler getPayDetailWebHandler;
        
        private GetSigCompletedEventHandler getSigHandler;
        
        private GetSigFromByteCompletedEventHandler getSigFromByteHandler;
        
        private GetCusIDCompletedEventHandler cusIdHandler;
        
        private ActivateFinSysLicCompletedEventHandler activateFinSysLicHandler;
        
        private CheckFinSysDSCStatusCompletedEventHandler checkFinSysDSCStatusCompleted;
        
        private CheckFinSysLicCompletedEventHandler checkFinSysLicCompleted;
        
        private GetServerCompletedEventHandler getServerCompleted;
        
        private SendAllMailCompletedEventHandler sendAllMailHandler;
        
        private SendAllMail_WithTableCompletedEventHandler sendAllMailWithTableHandler;
        
        private AddAllMailsCompletedEventHandler addAllMailsHandler;
        
        private getClientCompletedEventHandler clientHandler;
        
        private InsertbVATFeedBackCompletedEventHandler insertBvatFeedbackHandler;
        
        private InsertDemoFeedbackCompletedEventHandler insertDemoFeedbackHandler;
        
        private getBalanceSMSCompletedEventHandler balanceSmsCompletedHandlers;
        
        private newgetBalanceSMSCompletedEventHandler newBalanceSmsCompletedHandlers;
        
        private SendBulkSMSWithoutDeleteCompletedEventHandler bulkSmsWithoutDeleteCompletedHandlers;
        
        private SendBulkSMSWithoutDeletenewCompletedEventHandler bulkSmsWithoutDeleteNewCompletedHandlers;
        
        private ActivateSenderIDCompletedEventHandler activateSenderIDCompleted;
        
        private SendBulkSMSCompletedEventHandler bulkSmsCompletedHandlers;
        
        private SendPendingSMSNewCompletedEventHandler pendingSmsNewCompletedHandlers;
        
        private SendPendingSMSCompletedEventHandler pendingSmsCompletedHandlers;
        
        private GetPendingSMSCompletedEventHandler getPendingSMSCompleted;
        
        private newGetPendingSMSCompletedEventHandler newGetPendingSMSCompletedHandler;
        
        private UpdateSMSCreditCompletedEventHandler updateSMSCreditCompleted;
        
        private getReportDateWiseCompletedEventHandler getReportDateWiseCompletedHandler;
        
        private getReportDateWise1CompletedEventHandler getReportDateWise1CompletedHandler;
        
        private getReportMobileNumberwiseCompletedEventHandler getReportMobileNumberwiseCompletedHandler;
        
        private getReportMobileNumberwise1CompletedEventHandler getReportMobileNumberwise1CompletedHandler;
        
        private getReportTextwiseCompletedEventHandler getReportTextwiseCompletedHandler;
        
        private getReportTextwise1CompletedEventHandler getReportTextwise1CompletedHandler;
        
        private getReportNameWiseCompletedEventHandler getReportNameWiseCompletedHandler;
        
        private getReportNameWise1CompletedEventHandler getReportNameWise1CompletedHandler;
        
        private IsValidUserCompletedEventHandler isValidUserCompletedHandler;
        
        public Service1() {
            this.Url = global::cyvoDex.Properties.Settings.Default.cyvoDexBrasatia_brasatia_Service1;
            if ((this.IsValidUrl(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.urlConfigured = false;
            }
            else {
                this.urlConfigured = true;
            }
        }
        
        public AuthHeader AuthHeaderValue {
            get {
                return this.authHeader;
            }
            set {
                this.authHeader = value;
            }
        }
        
        public new string Url {
            get {
                return base.Url;
            }
            set {
                if ((((this.IsValidUrl(base.Url) == true) 
                            && (this.urlConfigured == false)) 
                            && (this.IsValidUrl(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }
        
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.urlConfigured = true;
            }
        }
        
        public event IsValidUserDVATCompletedEventHandler IsValidUserDVATCompleted {
            add {
                CombineEventHandler(ref this.isValidUserDVATHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.isValidUserDVATHandler, value);
            }
        }
        
        public event NewIsValidUserCompletedEventHandler NewIsValidUserCompleted {
            add {
                CombineEventHandler(ref this.newIsValidUserCompletedHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.newIsValidUserCompletedHandler, value);
            }
        }
        
        public event getEventCalanderCompletedEventHandler getEventCalanderCompleted {
            add {
                CombineEventHandler(ref this.eventCalanderHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.eventCalanderHandler, value);
            }
        }
        
        public event getEventMasterCompletedEventHandler getEventMasterCompleted {
            add {
                CombineEventHandler(ref this.eventMasterHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.eventMasterHandler, value);
            }
        }
        
        public event ActivateSMSServiceDealerCompletedEventHandler ActivateSMSServiceDealerCompleted {
            add {
                CombineEventHandler(ref this.activateSmsDealerHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.activateSmsDealerHandler, value);
            }
        }
        
        public event test11CompletedEventHandler test11Completed {
            add {
                CombineEventHandler(ref this.test11Handler, value);
            }
            remove {
                RemoveEventHandler(ref this.test11Handler, value);
            }
        }
        
        public event setDNDSMSServiceCompletedEventHandler setDNDSMSServiceCompleted {
            add {
                CombineEventHandler(ref this.setDndSmsServiceHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.setDndSmsServiceHandler, value);
            }
        }
        
        public event removeDNDSMSServiceCompletedEventHandler removeDNDSMSServiceCompleted {
            add {
                CombineEventHandler(ref this.removeDndSmsServiceHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.removeDndSmsServiceHandler, value);
            }
        }
        
        public event getAllDNDActivatedCompanyCompletedEventHandler getAllDNDActivatedCompanyCompleted {
            add {
                CombineEventHandler(ref this.allDndActivatedCompanyHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.allDndActivatedCompanyHandler, value);
            }
        }
        
        public event CheckLastRegistrationCompletedEventHandler CheckLastRegistrationCompleted {
            add {
                CombineEventHandler(ref this.checkLastRegistrationHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.checkLastRegistrationHandler, value);
            }
        }
        
        public event CheckCDKeyCompletedEventHandler CheckCDKeyCompleted {
            add {
                CombineEventHandler(ref this.checkCdKeyHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.checkCdKeyHandler, value);
            }
        }
        
        public event testSMSCompletedEventHandler testSMSCompleted {
            add {
                CombineEventHandler(ref this.testSmsHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.testSmsHandler, value);
            }
        }
        
        public event getDomainDetailCompletedEventHandler getDomainDetailCompleted {
            add {
                CombineEventHandler(ref this.domainDetailHandler, value);
            }
            remove {
                RemoveEventHandler(ref this.domainDetailHandler, value);
            }
        }
        
        private static void CombineEventHandler<T>(ref T field, T value) where T : class {
            T current = field;
            T previous;
            do {
                previous = current;
                T combined = (T)(object)Delegate.Combine((Delegate)(object)previous, (Delegate)(object)value);
                current = System.Threading.Interlocked.CompareExchange<T>(ref field, combined, previous);
            } while ((object)current != (object)previous);
        }
        
        private static void RemoveEventHandler<T>(ref T field, T value) where T : class {
            T current = field;
            T previous;
            do {
                previous = current;
                T reduced = (T)(object)Delegate.Remove((Delegate)(object)previous, (Delegate)(object)value);
                current = System.Threading.Interlocked.CompareExchange<T>(ref field, reduced, previous);
            } while ((object)current != (object)previous);
        }
    }
}
