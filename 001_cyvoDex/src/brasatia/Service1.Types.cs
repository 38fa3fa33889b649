/*
 * Declares the credential header for header-bearing calls, two synchronous string-returning calls,
 * a URL check, the completion delegates for the client's asynchronous calls, and typed event args
 * for four of them. On completion, a callback wraps the raw result array in one of these args
 * classes. A handler then reads Result, which first rethrows the call's error or cancellation and
 * only then unboxes index 0. Calls marked with the header attribute attach whatever AuthHeader the
 * AuthHeaderValue member holds at the moment they run.
 */
namespace cyvoDex.brasatia {
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    [XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthHeader : SoapHeader {
        
        /// <summary>
        /// This field is serialized as a child element of the header in the service namespace.
        /// XmlSerializer leaves out a null field, so the server then receives no user name element.
        /// </summary>
        public string UserName;
        
        /// <summary>
        /// The password is written as element text beside UserName, and this class applies no
        /// encoding or hashing of its own.
        /// </summary>
        public string Password;
    }
    
    public partial class Service1 {
        
        /// <summary>
        /// The header attribute makes the proxy read the AuthHeaderValue member when the call runs
        /// and write its contents into the request header. Credentials must therefore be assigned
        /// before calling, and changing them later affects only later calls.
        /// </summary>
        [SoapHeaderAttribute("AuthHeaderValue")]
        [SoapDocumentMethodAttribute("http://tempuri.org/GetCompanyDate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public string GetCompanyDate(string company) {
            // company is the single wrapped parameter, placed by position exactly like the
            // arguments in the other calls.
            object[] results = this.Invoke("GetCompanyDate", new object[] {
                        company});
            // The reply arrives as text rather than a DateTime, so any parsing, and its culture
            // rules, falls to the caller. A null reply casts to null instead of throwing.
            return ((string)(results[0]));
        }
        
        [SoapHeaderAttribute("AuthHeaderValue")]
        [SoapDocumentMethodAttribute("http://tempuri.org/GetDateTime", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public string GetDateTime() {
            // This call follows the same header rule as GetCompanyDate but takes no parameters, so
            // the argument array is empty.
            object[] results = this.Invoke("GetDateTime", new object[0]);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Returns true only for a localhost host (compared ignoring case) on a port of 1024 or
        /// above. For example, localhost on port 8080 gives true, while localhost on port 80, or
        /// any other host on 8080, gives false.
        /// </summary>
        private bool IsValidUrl(string url) {
            // Null and empty input are rejected before parsing, because the Uri constructor throws
            // on both.
            if (((url == null) 
                        || (url == string.Empty))) {
                return false;
            }
            // A relative or malformed string makes this constructor throw UriFormatException,
            // which the method does not catch. A URL with no explicit port takes the scheme
            // default, so a plain http address reports 80 and fails the port test.
            System.Uri wsUri = new System.Uri(url);
            if (((wsUri.Port >= 1024) 
                        && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }
    }

    /// <summary>
    /// Each handler type takes the sender and either AsyncCompletedEventArgs or a subclass. The
    /// plain ones carry only Error, Cancelled and UserState, so their handlers get no returned
    /// value.
    /// </summary>
    public delegate void ActivateFinSysLicCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void ActivateSenderIDCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void ActivateSMSServiceDealerCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void AddAllMailsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void BindPatchProductMasterCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CalculateTaxCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void ChangeCDKeyGSTCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckCDKeyCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckCDKeyGSTCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckDCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckFinSysDSCStatusCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckFinSysLicCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckLastRegistrationCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckLicPeriodCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckModuleCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckRequestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckSrvCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckSrvGenCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckSrvNewCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckvalidityCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CheckvalidityForTDCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CHKSTCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void CreateSetupDownloadRequestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void DeleteSMSSenderNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetActiveYearCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getAllDNDActivatedCompanyCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getBalanceSMSCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getClientCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetCusIDCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getCustomerIDCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getDomainDetailCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    /// <summary>
    /// This delegate and the getEventMaster one take typed args whose Result exposes the DataSet
    /// the service returned.
    /// </summary>
    public delegate void getEventCalanderCompletedEventHandler(object sender, getEventCalanderCompletedEventArgs e);

    public delegate void getEventMasterCompletedEventHandler(object sender, getEventMasterCompletedEventArgs e);

    public delegate void GetGSTReturnDueDateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getHeaderByIDCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getManCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getManNewCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetOGCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetPayDetailCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetPayDetailWebCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getPayrollActivationDateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getPayrollActiveModuleCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetPendingSMSCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetPublicIPCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetPublicPortCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportDateWiseCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportDateWise1CompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportMobileNumberwiseCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportMobileNumberwise1CompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportNameWiseCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportNameWise1CompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportTextwiseCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getReportTextwise1CompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetServerCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetSigCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetSigFromByteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void getSMSSenderNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void GetSrvDateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void HelloWorldCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void InsertbVATFeedBackCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void InsertDemoFeedbackCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void IsValidUserCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    /// <summary>
    /// IsValidUserDVAT and NewIsValidUser take typed args whose Result yields the double from the
    /// reply.
    /// </summary>
    public delegate void IsValidUserDVATCompletedEventHandler(object sender, IsValidUserDVATCompletedEventArgs e);

    public delegate void newgetBalanceSMSCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void newGetPendingSMSCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void NewIsValidUserCompletedEventHandler(object sender, NewIsValidUserCompletedEventArgs e);

    public delegate void removeDNDSMSServiceCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SaveDetailCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SaveDetailExtCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendAllMailCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendAllMail_WithTableCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendBulkSMSCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendBulkSMSWithoutDeleteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendBulkSMSWithoutDeletenewCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendMailCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendMailwithAttachmentCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendPendingSMSCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void SendPendingSMSNewCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void setDNDSMSServiceCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void setSMSSenderNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void test11CompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void testSMSCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void UpdatePublicIPCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void UpdateSetupDownloadRequestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void UpdateSMSCreditCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void updatevalidityForTDCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public delegate void VerifyADPCompletedEventHandler(object sender, AsyncCompletedEventArgs e);

    public partial class IsValidUserDVATCompletedEventArgs : AsyncCompletedEventArgs {
        
        /// <summary>
        /// Holds the raw array handed over at completion. Index 0 is the return value, and it is
        /// read only through Result.
        /// </summary>
        private object[] results;
        
        /// <summary>
        /// The constructor is internal, so only the client's completion callback builds these args.
        /// Error, Cancelled and UserState are stored by the base class.
        /// </summary>
        internal IsValidUserDVATCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public double Result {
            get {
                // Throws TargetInvocationException wrapping Error if the call failed, or
                // InvalidOperationException if it was cancelled. As a result, results[0] is read
                // only after a successful call.
                this.RaiseExceptionIfNecessary();
                // Unboxing throws if the slot holds null or any type other than double.
                return ((double)(this.results[0]));
            }
        }
    }

    public partial class NewIsValidUserCompletedEventArgs : AsyncCompletedEventArgs {
        
        private object[] results;
        
        /// <summary>
        /// This class follows the same pattern as IsValidUserDVATCompletedEventArgs: it stores the
        /// array here and leaves the rest to the base class.
        /// </summary>
        internal NewIsValidUserCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public double Result {
            get {
                // The guard runs before the unboxing, so a failed or cancelled NewIsValidUser call
                // surfaces as an exception here rather than as a number.
                this.RaiseExceptionIfNecessary();
                return ((double)(this.results[0]));
            }
        }
    }

    public partial class getEventCalanderCompletedEventArgs : AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal getEventCalanderCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <summary>
        /// The error and cancellation check comes first, exactly as in the double-returning args.
        /// </summary>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                // The reference cast returns null when the service sent no DataSet, so handlers
                // must check for null before reading Tables.
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }

    public partial class getEventMasterCompletedEventArgs : AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal getEventMasterCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <summary>
        /// This property mirrors the calendar args, including the error check and the possibly null
        /// DataSet.
        /// </summary>
        public System.Data.DataSet Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Data.DataSet)(this.results[0]));
            }
        }
    }

}
