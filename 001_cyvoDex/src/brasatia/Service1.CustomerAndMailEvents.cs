/*
 * Exposes completion events on the Service1 SOAP client proxy, one per remote operation, covering
 * customer lookup, SMS sender names, payroll, GST and tax, public IP and port, mail sending, setup
 * downloads and detail saving. Each event has explicit add and remove accessors that pass
 * subscriptions straight to a private delegate field, so that field, not the event, holds the
 * current invocation list. Anything that invokes one of these fields reaches only the handlers
 * present in it at that moment, so a handler attached after the field is invoked misses that
 * result.
 */
namespace cyvoDex.brasatia {
    using System.Web.Services;
    using System.Web.Services.Protocols;

    public partial class Service1 : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public event getManCompletedEventHandler getManCompleted {
            // The += builds a new combined delegate and stores it back in the field. Adding the
            // same handler twice puts it in the list twice, so it runs twice per invocation.
            add { getManCompletedHandler += value; }
            // The -= takes out the last matching occurrence of the handler. Removing one that was
            // never added leaves the field unchanged. Removing the only subscriber sets the field
            // to null, so any invocation of it needs a null check.
            remove { getManCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event getManNewCompletedEventHandler getManNewCompleted {
            add { getManNewCompletedHandler += value; }
            remove { getManNewCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event getSMSSenderNameCompletedEventHandler getSMSSenderNameCompleted {
            // The backing field is spelled with Sms casing while the event uses SMS. The pairing
            // is written by hand, so renaming either side must keep the two in step.
            add { getSmsSenderNameCompletedHandler += value; }
            remove { getSmsSenderNameCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event setSMSSenderNameCompletedEventHandler setSMSSenderNameCompleted {
            add { setSmsSenderNameCompletedHandler += value; }
            remove { setSmsSenderNameCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event DeleteSMSSenderNameCompletedEventHandler DeleteSMSSenderNameCompleted {
            // The field begins with a lowercase delete while the event begins with Delete, which
            // is the same hand-kept pairing as the SMS getter and setter above.
            add { deleteSmsSenderNameCompletedHandler += value; }
            remove { deleteSmsSenderNameCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event getPayrollActivationDateCompletedEventHandler getPayrollActivationDateCompleted {
            add { getPayrollActivationDateCompletedHandler += value; }
            remove { getPayrollActivationDateCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event getPayrollActiveModuleCompletedEventHandler getPayrollActiveModuleCompleted {
            add { getPayrollActiveModuleCompletedHandler += value; }
            remove { getPayrollActiveModuleCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event getHeaderByIDCompletedEventHandler getHeaderByIDCompleted {
            // The field uses Id where the event name uses ID, so a search by the exact event name
            // will not find its backing field.
            add { getHeaderByIdCompletedHandler += value; }
            remove { getHeaderByIdCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event getCustomerIDCompletedEventHandler getCustomerIDCompleted {
            // Unlike its neighbours, this event stores handlers in customerIdHandler rather than
            // in a field named after the event.
            add { customerIdHandler += value; }
            remove { customerIdHandler -= value; }
        }
        
        /// <remarks/>
        public event VerifyADPCompletedEventHandler VerifyADPCompleted {
            add { VerifyADPCompletedHandler += value; }
            remove { VerifyADPCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event GetGSTReturnDueDateCompletedEventHandler GetGSTReturnDueDateCompleted {
            add { GetGSTReturnDueDateCompletedHandler += value; }
            remove { GetGSTReturnDueDateCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event GetActiveYearCompletedEventHandler GetActiveYearCompleted {
            add { GetActiveYearCompletedHandler += value; }
            remove { GetActiveYearCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event ChangeCDKeyGSTCompletedEventHandler ChangeCDKeyGSTCompleted {
            add { ChangeCDKeyGSTCompletedHandler += value; }
            remove { ChangeCDKeyGSTCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event CalculateTaxCompletedEventHandler CalculateTaxCompleted {
            add { CalculateTaxCompletedHandler += value; }
            remove { CalculateTaxCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event HelloWorldCompletedEventHandler HelloWorldCompleted {
            add { HelloWorldCompletedHandler += value; }
            remove { HelloWorldCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event GetPublicIPCompletedEventHandler GetPublicIPCompleted {
            // GetPublicIP, GetPublicPort and UpdatePublicIP each keep their own field, so a
            // handler on one of them is never called for the others.
            add { GetPublicIPCompletedHandler += value; }
            remove { GetPublicIPCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event GetPublicPortCompletedEventHandler GetPublicPortCompleted {
            add { GetPublicPortCompletedHandler += value; }
            remove { GetPublicPortCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event UpdatePublicIPCompletedEventHandler UpdatePublicIPCompleted {
            add { UpdatePublicIPCompletedHandler += value; }
            remove { UpdatePublicIPCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event CHKSTCompletedEventHandler CHKSTCompleted {
            add { CHKSTCompletedHandler += value; }
            remove { CHKSTCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event GetOGCompletedEventHandler GetOGCompleted {
            add { GetOGCompletedHandler += value; }
            remove { GetOGCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event CheckCDKeyGSTCompletedEventHandler CheckCDKeyGSTCompleted {
            add { CheckCDKeyGSTCompletedHandler += value; }
            remove { CheckCDKeyGSTCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event SendMailwithAttachmentCompletedEventHandler SendMailwithAttachmentCompleted {
            // SendMailwithAttachment and SendMail have separate fields, so subscribing to one does
            // not subscribe to the other.
            add { SendMailwithAttachmentCompletedHandler += value; }
            remove { SendMailwithAttachmentCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event BindPatchProductMasterCompletedEventHandler BindPatchProductMasterCompleted {
            add { BindPatchProductMasterCompletedHandler += value; }
            remove { BindPatchProductMasterCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event SendMailCompletedEventHandler SendMailCompleted {
            add { SendMailCompletedHandler += value; }
            remove { SendMailCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event UpdateSetupDownloadRequestCompletedEventHandler UpdateSetupDownloadRequestCompleted {
            // From here on the backing fields start with a lowercase letter, unlike the
            // Pascal-case fields used for the GST, tax and mail events.
            add { updateSetupDownloadRequestCompletedHandler += value; }
            remove { updateSetupDownloadRequestCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event SaveDetailExtCompletedEventHandler SaveDetailExtCompleted {
            add { saveDetailExtCompletedHandler += value; }
            remove { saveDetailExtCompletedHandler -= value; }
        }
        
        /// <remarks/>
        public event SaveDetailCompletedEventHandler SaveDetailCompleted {
            // SaveDetail and SaveDetailExt are separate events with separate fields. Code that
            // wants both results must subscribe to each one.
            add { saveDetailCompletedHandler += value; }
            remove { saveDetailCompletedHandler -= value; }
        }
    }
}
