/*
 * Exposes part of a generated SOAP client for a remote service: callers either block on a
 * synchronous call whose return value is unpacked from the first element of the response array, or
 * start an asynchronous call that later raises a completion event. The event accessors only
 * forward subscribe and unsubscribe to private delegate fields, and the completion methods read
 * those fields when the base class reports that a call finished. Each asynchronous starter lazily
 * creates one SendOrPostCallback, keeps it in a field and reuses it, so that callback field and
 * its handler field are the state shared between a starter and its completion method.
 */
namespace cyvoDex.brasatia {
    using System.Data;
    
    
    public partial class Service1 : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Explicit add and remove accessors keep subscribers in a private delegate field; += on a
        /// null field yields the single handler, and removing the last handler sets the field back
        /// to null. The completion methods in this class test for that null before raising. Every
        /// accessor pair below follows this pattern.
        /// </summary>
        public event getBalanceSMSCompletedEventHandler getBalanceSMSCompleted {
            add { this.balanceSmsCompletedHandlers += value; }
            remove { this.balanceSmsCompletedHandlers -= value; }
        }
        
        public event newgetBalanceSMSCompletedEventHandler newgetBalanceSMSCompleted {
            add { this.newBalanceSmsCompletedHandlers += value; }
            remove { this.newBalanceSmsCompletedHandlers -= value; }
        }
        
        public event SendBulkSMSWithoutDeleteCompletedEventHandler SendBulkSMSWithoutDeleteCompleted {
            add { this.bulkSmsWithoutDeleteCompletedHandlers += value; }
            remove { this.bulkSmsWithoutDeleteCompletedHandlers -= value; }
        }
        
        public event SendBulkSMSWithoutDeletenewCompletedEventHandler SendBulkSMSWithoutDeletenewCompleted {
            add { this.bulkSmsWithoutDeleteNewCompletedHandlers += value; }
            remove { this.bulkSmsWithoutDeleteNewCompletedHandlers -= value; }
        }
        
        public event ActivateSenderIDCompletedEventHandler ActivateSenderIDCompleted {
            add { this.activateSenderIDCompleted += value; }
            remove { this.activateSenderIDCompleted -= value; }
        }
        
        public event SendBulkSMSCompletedEventHandler SendBulkSMSCompleted {
            add { this.bulkSmsCompletedHandlers += value; }
            remove { this.bulkSmsCompletedHandlers -= value; }
        }
        
        public event SendPendingSMSNewCompletedEventHandler SendPendingSMSNewCompleted {
            add { this.pendingSmsNewCompletedHandlers += value; }
            remove { this.pendingSmsNewCompletedHandlers -= value; }
        }
        
        public event SendPendingSMSCompletedEventHandler SendPendingSMSCompleted {
            add { this.pendingSmsCompletedHandlers += value; }
            remove { this.pendingSmsCompletedHandlers -= value; }
        }
        
        public event GetPendingSMSCompletedEventHandler GetPendingSMSCompleted {
            add { this.getPendingSMSCompleted += value; }
            remove { this.getPendingSMSCompleted -= value; }
        }
        
        public event newGetPendingSMSCompletedEventHandler newGetPendingSMSCompleted {
            add { this.newGetPendingSMSCompletedHandler += value; }
            remove { this.newGetPendingSMSCompletedHandler -= value; }
        }
        
        public event UpdateSMSCreditCompletedEventHandler UpdateSMSCreditCompleted {
            add { this.updateSMSCreditCompleted += value; }
            remove { this.updateSMSCreditCompleted -= value; }
        }
        
        public event getReportDateWiseCompletedEventHandler getReportDateWiseCompleted {
            add { this.getReportDateWiseCompletedHandler += value; }
            remove { this.getReportDateWiseCompletedHandler -= value; }
        }
        
        public event getReportDateWise1CompletedEventHandler getReportDateWise1Completed {
            add { this.getReportDateWise1CompletedHandler += value; }
            remove { this.getReportDateWise1CompletedHandler -= value; }
        }
        
        public event getReportMobileNumberwiseCompletedEventHandler getReportMobileNumberwiseCompleted {
            add { this.getReportMobileNumberwiseCompletedHandler += value; }
            remove { this.getReportMobileNumberwiseCompletedHandler -= value; }
        }
        
        public event getReportMobileNumberwise1CompletedEventHandler getReportMobileNumberwise1Completed {
            add { this.getReportMobileNumberwise1CompletedHandler += value; }
            remove { this.getReportMobileNumberwise1CompletedHandler -= value; }
        }
        
        public event getReportTextwiseCompletedEventHandler getReportTextwiseCompleted {
            add { this.getReportTextwiseCompletedHandler += value; }
            remove { this.getReportTextwiseCompletedHandler -= value; }
        }
        
        public event getReportTextwise1CompletedEventHandler getReportTextwise1Completed {
            add { this.getReportTextwise1CompletedHandler += value; }
            remove { this.getReportTextwise1CompletedHandler -= value; }
        }
        
        public event getReportNameWiseCompletedEventHandler getReportNameWiseCompleted {
            add { this.getReportNameWiseCompletedHandler += value; }
            remove { this.getReportNameWiseCompletedHandler -= value; }
        }
        
        public event getReportNameWise1CompletedEventHandler getReportNameWise1Completed {
            add { this.getReportNameWise1CompletedHandler += value; }
            remove { this.getReportNameWise1CompletedHandler -= value; }
        }
        
        public event IsValidUserCompletedEventHandler IsValidUserCompleted {
            add { this.isValidUserCompletedHandler += value; }
            remove { this.isValidUserCompletedHandler -= value; }
        }
        
        /// <summary>
        /// Document/literal, wrapped: the method name becomes the wrapper element and each argument
        /// a child element named after its parameter, under the tempuri namespace. The first string
        /// is the SOAPAction header value.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsValidUserDVAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public double IsValidUserDVAT(short CompanyID, string AdminUserName, string AdminPassword) {
            // Invoke serializes the arguments in this order, sends the request and blocks until
            // the response is parsed. A SOAP fault from the server surfaces here as an exception,
            // not as a return value.
            object[] results = this.Invoke("IsValidUserDVAT", new object[] {
                        CompanyID,
                        AdminUserName,
                        AdminPassword});
            // The response array holds the return value at index 0. The unboxing needs a boxed
            // double exactly, and a null element would throw instead of yielding zero.
            return ((double)(results[0]));
        }
        
        /// <summary>
        /// Passing null as userState means a completion handler cannot tell this call apart from
        /// others started the same way.
        /// </summary>
        public void IsValidUserDVATAsync(short CompanyID, string AdminUserName, string AdminPassword) {
            this.IsValidUserDVATAsync(CompanyID, AdminUserName, AdminPassword, null);
        }
        
        public void IsValidUserDVATAsync(short CompanyID, string AdminUserName, string AdminPassword, object userState) {
            // The callback is created on first use and then reused, so repeated calls allocate no
            // new delegate. The check is unlocked, but a race here can only create two delegates
            // to the same method.
            if ((this.isValidUserDvatCallback == null)) {
                this.isValidUserDvatCallback = new System.Threading.SendOrPostCallback(this.OnIsValidUserDvatOperationCompleted);
            }
            // InvokeAsync returns at once. When the response or an error arrives, the base class
            // posts isValidUserDvatCallback through the synchronization context captured at this
            // call, passing an InvokeCompletedEventArgs with results, error, cancellation flag and
            // userState.
            this.InvokeAsync("IsValidUserDVAT", new object[] {
                        CompanyID,
                        AdminUserName,
                        AdminPassword}, this.isValidUserDvatCallback, userState);
        }
        
        /// <summary>
        /// Runs on the posted context and rewraps the base-class arguments into the typed
        /// IsValidUserDVATCompletedEventArgs, so subscribers see the same Results, Error, Cancelled
        /// and UserState.
        /// </summary>
        private void OnIsValidUserDvatOperationCompleted(object arg) {
            // With no subscriber, the result and any Error are dropped without notice.
            if ((this.isValidUserDVATHandler != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.isValidUserDVATHandler(this, new IsValidUserDVATCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same call shape as IsValidUserDVAT with a fourth argument, Place, sent last. Invoke
        /// matches the array positionally against this method's parameters, so the order here has
        /// to follow the signature.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NewIsValidUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public double NewIsValidUser(short CompanyID, string AdminUserName, string AdminPassword, short Place) {
            object[] results = this.Invoke("NewIsValidUser", new object[] {
                        CompanyID,
                        AdminUserName,
                        AdminPassword,
                        Place});
            // As above, index 0 carries the returned double; any other boxed numeric type would
            // throw InvalidCastException.
            return ((double)(results[0]));
        }
        
        public void NewIsValidUserAsync(short CompanyID, string AdminUserName, string AdminPassword, short Place) {
            this.NewIsValidUserAsync(CompanyID, AdminUserName, AdminPassword, Place, null);
        }
        
        public void NewIsValidUserAsync(short CompanyID, string AdminUserName, string AdminPassword, short Place, object userState) {
            // Uses its own callback field, separate from the one for IsValidUserDVAT, so each
            // completion is routed to its matching method.
            if ((this.newIsValidUserCallback == null)) {
                this.newIsValidUserCallback = new System.Threading.SendOrPostCallback(this.OnNewIsValidUserOperationCompleted);
            }
            this.InvokeAsync("NewIsValidUser", new object[] {
                        CompanyID,
                        AdminUserName,
                        AdminPassword,
                        Place}, this.newIsValidUserCallback, userState);
        }
        
        /// <summary>
        /// Raises newIsValidUserCompletedHandler only if someone subscribed; otherwise the outcome
        /// of the call is lost.
        /// </summary>
        private void OnNewIsValidUserOperationCompleted(object arg) {
            if ((this.newIsValidUserCompletedHandler != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.newIsValidUserCompletedHandler(this, new NewIsValidUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes no arguments, so an empty array is sent and the request body is just the wrapper
        /// element.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getEventCalander", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet getEventCalander() {
            object[] results = this.Invoke("getEventCalander", new object[0]);
            // A reference cast lets a null result pass through as null, unlike the double unboxing
            // above, so callers have to check the returned DataSet.
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <summary>
        /// Convenience overload; the null userState reaches the completion event args unchanged.
        /// </summary>
        public void getEventCalanderAsync() {
            this.getEventCalanderAsync(null);
        }
        
        public void getEventCalanderAsync(object userState) {
            if ((this.getEventCalanderCallback == null)) {
                this.getEventCalanderCallback = new System.Threading.SendOrPostCallback(this.OnGetEventCalanderOperationCompleted);
            }
            // The callback and handler fields are separate from those for getEventMaster, so both
            // calls may be pending at once, with each completion routed to its own method.
            this.InvokeAsync("getEventCalander", new object[0], this.getEventCalanderCallback, userState);
        }
        
        /// <summary>
        /// Converts the untyped completion argument into getEventCalanderCompletedEventArgs before
        /// raising eventCalanderHandler.
        /// </summary>
        private void OnGetEventCalanderOperationCompleted(object arg) {
            if ((this.eventCalanderHandler != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.eventCalanderHandler(this, new getEventCalanderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Mirrors getEventCalander with only the operation changed. The Invoke string has to match
        /// this method's name, because the base class looks up the serialization metadata by that
        /// name.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getEventMaster", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet getEventMaster() {
            object[] results = this.Invoke("getEventMaster", new object[0]);
            // Null from the service passes through as null here too.
            return ((System.Data.DataSet)(results[0]));
        }
        
        public void getEventMasterAsync() {
            this.getEventMasterAsync(null);
        }
        
        /// <summary>
        /// Same lazy creation of a reusable callback as the other asynchronous starters.
        /// </summary>
        public void getEventMasterAsync(object userState) {
            if ((this.getEventMasterCallback == null)) {
                this.getEventMasterCallback = new System.Threading.SendOrPostCallback(this.OnGetEventMasterOperationCompleted);
            }
            // Returns immediately; the result arrives only through getEventMasterCallback.
            this.InvokeAsync("getEventMaster", new object[0], this.getEventMasterCallback, userState);
        }
        
        /// <summary>
        /// Runs once per finished getEventMaster call, whether it succeeded, failed or was
        /// cancelled.
        /// </summary>
        private void OnGetEventMasterOperationCompleted(object arg) {
            // Subscribers receive failures through the Error property of the event args rather
            // than as a thrown exception, and nothing is reported when eventMasterHandler is null.
            if ((this.eventMasterHandler != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.eventMasterHandler(this, new getEventMasterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}
