/*
 * Exposes the completion events of this SOAP client's asynchronous operations. Each event uses
 * explicit add and remove accessors that store its subscribers in a multicast delegate field of
 * the same class. Subscribing goes through Delegate.Combine and unsubscribing through
 * Delegate.Remove, so each field holds either null or the full list of handlers for exactly one
 * event. Any code that raises one of these events must read the matching field, because no
 * compiler-generated backing store exists for them.
 */
using System;
using System.Collections.Generic;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace cyvoDex.brasatia {
public partial class Service1 : System.Web.Services.Protocols.SoapHttpClientProtocol {

    /// <summary>
    /// Every event below follows this shape. A null field means nobody is subscribed, so whatever
    /// raises the event has to check for null before invoking it.
    /// </summary>
    public event CheckDCompletedEventHandler CheckDCompleted {
        add {
            // Combine returns the new handler itself when the field is null, and returns the field
            // unchanged when value is null. That means the first subscription and a null
            // subscription need no special handling. The cast is required because Combine is typed
            // to return the base Delegate.
            this.checkDHandler = ((CheckDCompletedEventHandler)(global::System.Delegate.Combine(this.checkDHandler, value)));
        }
        remove {
            // Remove takes out the last matching occurrence in the invocation list. A handler that
            // was never added leaves the field as it was. Removing the only remaining handler sets
            // the field back to null.
            this.checkDHandler = ((CheckDCompletedEventHandler)(global::System.Delegate.Remove(this.checkDHandler, value)));
        }
    }
    
    /// <summary>
    /// Subscribing the same handler twice puts it in the list twice. It then runs twice per
    /// completion and needs two removals to disappear completely.
    /// </summary>
    public event CreateSetupDownloadRequestCompletedEventHandler CreateSetupDownloadRequestCompleted {
        add {
            // Delegates are immutable, so Combine builds a new list and the assignment swaps it
            // into the field. An invocation list already read by code raising the event is not
            // altered by this subscription.
            this.createSetupDownloadRequestHandler = ((CreateSetupDownloadRequestCompletedEventHandler)(global::System.Delegate.Combine(this.createSetupDownloadRequestHandler, value)));
        }
        remove {
            this.createSetupDownloadRequestHandler = ((CreateSetupDownloadRequestCompletedEventHandler)(global::System.Delegate.Remove(this.createSetupDownloadRequestHandler, value)));
        }
    }
    
    /// <summary>
    /// When the combined delegate is invoked, its handlers run in the order they were subscribed.
    /// If one throws, the handlers after it in the list do not run.
    /// </summary>
    public event CheckRequestCompletedEventHandler CheckRequestCompleted {
        add {
            this.checkRequestHandler = ((CheckRequestCompletedEventHandler)(global::System.Delegate.Combine(this.checkRequestHandler, value)));
        }
        remove {
            this.checkRequestHandler = ((CheckRequestCompletedEventHandler)(global::System.Delegate.Remove(this.checkRequestHandler, value)));
        }
    }
    
    /// <summary>
    /// The add and remove bodies must name the same field. If they named different fields, handlers
    /// could be added but never unsubscribed, or removals would silently do nothing.
    /// </summary>
    public event GetSrvDateCompletedEventHandler GetSrvDateCompleted {
        add {
            this.getSrvDateHandler = ((GetSrvDateCompletedEventHandler)(global::System.Delegate.Combine(this.getSrvDateHandler, value)));
        }
        remove {
            this.getSrvDateHandler = ((GetSrvDateCompletedEventHandler)(global::System.Delegate.Remove(this.getSrvDateHandler, value)));
        }
    }
    
    public event CheckLicPeriodCompletedEventHandler CheckLicPeriodCompleted {
        add {
            this.checkLicPeriodHandler = ((CheckLicPeriodCompletedEventHandler)(global::System.Delegate.Combine(this.checkLicPeriodHandler, value)));
        }
        remove {
            this.checkLicPeriodHandler = ((CheckLicPeriodCompletedEventHandler)(global::System.Delegate.Remove(this.checkLicPeriodHandler, value)));
        }
    }
    
    /// <summary>
    /// The delegate type in the cast must equal the event's own type. Combine throws if asked to
    /// join delegates of different types, and the event signature guarantees that value already
    /// matches.
    /// </summary>
    public event CheckModuleCompletedEventHandler CheckModuleCompleted {
        add {
            this.checkModuleHandler = ((CheckModuleCompletedEventHandler)(global::System.Delegate.Combine(this.checkModuleHandler, value)));
        }
        remove {
            this.checkModuleHandler = ((CheckModuleCompletedEventHandler)(global::System.Delegate.Remove(this.checkModuleHandler, value)));
        }
    }
    
    public event CheckSrvNewCompletedEventHandler CheckSrvNewCompleted {
        add {
            this.checkSrvNewHandler = ((CheckSrvNewCompletedEventHandler)(global::System.Delegate.Combine(this.checkSrvNewHandler, value)));
        }
        remove {
            this.checkSrvNewHandler = ((CheckSrvNewCompletedEventHandler)(global::System.Delegate.Remove(this.checkSrvNewHandler, value)));
        }
    }
    
    public event CheckvalidityForTDCompletedEventHandler CheckvalidityForTDCompleted {
        add {
            this.checkValidityForTDHandler = ((CheckvalidityForTDCompletedEventHandler)(global::System.Delegate.Combine(this.checkValidityForTDHandler, value)));
        }
        remove {
            this.checkValidityForTDHandler = ((CheckvalidityForTDCompletedEventHandler)(global::System.Delegate.Remove(this.checkValidityForTDHandler, value)));
        }
    }
    
    /// <summary>
    /// The event name and its delegate type both begin with a lowercase letter, while the field
    /// uses its own spelling. Subscribers bind to the event name, so renaming the event affects
    /// every caller that attaches to it.
    /// </summary>
    public event updatevalidityForTDCompletedEventHandler updatevalidityForTDCompleted {
        add {
            this.updateValidityForTDHandler = ((updatevalidityForTDCompletedEventHandler)(global::System.Delegate.Combine(this.updateValidityForTDHandler, value)));
        }
        remove {
            this.updateValidityForTDHandler = ((updatevalidityForTDCompletedEventHandler)(global::System.Delegate.Remove(this.updateValidityForTDHandler, value)));
        }
    }
    
    public event CheckvalidityCompletedEventHandler CheckvalidityCompleted {
        add {
            this.checkValidityHandler = ((CheckvalidityCompletedEventHandler)(global::System.Delegate.Combine(this.checkValidityHandler, value)));
        }
        remove {
            this.checkValidityHandler = ((CheckvalidityCompletedEventHandler)(global::System.Delegate.Remove(this.checkValidityHandler, value)));
        }
    }
    
    /// <summary>
    /// This event sits beside one whose name adds a suffix, and another further down, yet each has
    /// a separate field. Subscribing to one never delivers completions of the others.
    /// </summary>
    public event CheckSrvCompletedEventHandler CheckSrvCompleted {
        add {
            this.checkSrvHandler = ((CheckSrvCompletedEventHandler)(global::System.Delegate.Combine(this.checkSrvHandler, value)));
        }
        remove {
            this.checkSrvHandler = ((CheckSrvCompletedEventHandler)(global::System.Delegate.Remove(this.checkSrvHandler, value)));
        }
    }
    
    public event CheckSrvGenCompletedEventHandler CheckSrvGenCompleted {
        add {
            this.checkSrvGenHandler = ((CheckSrvGenCompletedEventHandler)(global::System.Delegate.Combine(this.checkSrvGenHandler, value)));
        }
        remove {
            this.checkSrvGenHandler = ((CheckSrvGenCompletedEventHandler)(global::System.Delegate.Remove(this.checkSrvGenHandler, value)));
        }
    }
    
    public event GetPayDetailCompletedEventHandler GetPayDetailCompleted {
        add {
            this.getPayDetailHandler = ((GetPayDetailCompletedEventHandler)(global::System.Delegate.Combine(this.getPayDetailHandler, value)));
        }
        remove {
            this.getPayDetailHandler = ((GetPayDetailCompletedEventHandler)(global::System.Delegate.Remove(this.getPayDetailHandler, value)));
        }
    }
    
    public event GetPayDetailWebCompletedEventHandler GetPayDetailWebCompleted {
        add {
            this.getPayDetailWebHandler = ((GetPayDetailWebCompletedEventHandler)(global::System.Delegate.Combine(this.getPayDetailWebHandler, value)));
        }
        remove {
            this.getPayDetailWebHandler = ((GetPayDetailWebCompletedEventHandler)(global::System.Delegate.Remove(this.getPayDetailWebHandler, value)));
        }
    }
    
    /// <summary>
    /// This event and the next one keep distinct fields. A handler meant for both completions has
    /// to be subscribed to each event separately.
    /// </summary>
    public event GetSigCompletedEventHandler GetSigCompleted {
        add {
            this.getSigHandler = ((GetSigCompletedEventHandler)(global::System.Delegate.Combine(this.getSigHandler, value)));
        }
        remove {
            this.getSigHandler = ((GetSigCompletedEventHandler)(global::System.Delegate.Remove(this.getSigHandler, value)));
        }
    }
    
    public event GetSigFromByteCompletedEventHandler GetSigFromByteCompleted {
        add {
            this.getSigFromByteHandler = ((GetSigFromByteCompletedEventHandler)(global::System.Delegate.Combine(this.getSigFromByteHandler, value)));
        }
        remove {
            this.getSigFromByteHandler = ((GetSigFromByteCompletedEventHandler)(global::System.Delegate.Remove(this.getSigFromByteHandler, value)));
        }
    }
    
    /// <summary>
    /// The field name here differs from the event name by more than a suffix. Anything that raises
    /// this event must use that field, not one derived from the event's name.
    /// </summary>
    public event GetCusIDCompletedEventHandler GetCusIDCompleted {
        add {
            this.cusIdHandler = ((GetCusIDCompletedEventHandler)(global::System.Delegate.Combine(this.cusIdHandler, value)));
        }
        remove {
            this.cusIdHandler = ((GetCusIDCompletedEventHandler)(global::System.Delegate.Remove(this.cusIdHandler, value)));
        }
    }
    
    public event ActivateFinSysLicCompletedEventHandler ActivateFinSysLicCompleted {
        add {
            this.activateFinSysLicHandler = ((ActivateFinSysLicCompletedEventHandler)(global::System.Delegate.Combine(this.activateFinSysLicHandler, value)));
        }
        remove {
            this.activateFinSysLicHandler = ((ActivateFinSysLicCompletedEventHandler)(global::System.Delegate.Remove(this.activateFinSysLicHandler, value)));
        }
    }
    
    /// <summary>
    /// The backing field is named like the event itself rather than with a Handler suffix. The
    /// accessors still treat it as a plain delegate field, exactly like the others.
    /// </summary>
    public event CheckFinSysDSCStatusCompletedEventHandler CheckFinSysDSCStatusCompleted {
        add {
            this.checkFinSysDSCStatusCompleted = ((CheckFinSysDSCStatusCompletedEventHandler)(global::System.Delegate.Combine(this.checkFinSysDSCStatusCompleted, value)));
        }
        remove {
            this.checkFinSysDSCStatusCompleted = ((CheckFinSysDSCStatusCompletedEventHandler)(global::System.Delegate.Remove(this.checkFinSysDSCStatusCompleted, value)));
        }
    }
    
    /// <summary>
    /// This accessor uses the same naming pattern as the one above. Both accessors touch only this
    /// field, so the two events stay independent.
    /// </summary>
    public event CheckFinSysLicCompletedEventHandler CheckFinSysLicCompleted {
        add {
            this.checkFinSysLicCompleted = ((CheckFinSysLicCompletedEventHandler)(global::System.Delegate.Combine(this.checkFinSysLicCompleted, value)));
        }
        remove {
            this.checkFinSysLicCompleted = ((CheckFinSysLicCompletedEventHandler)(global::System.Delegate.Remove(this.checkFinSysLicCompleted, value)));
        }
    }
    
    /// <summary>
    /// This event has the same field naming as the two before it. Null when there are no
    /// subscribers, and otherwise the full combined list.
    /// </summary>
    public event GetServerCompletedEventHandler GetServerCompleted {
        add {
            this.getServerCompleted = ((GetServerCompletedEventHandler)(global::System.Delegate.Combine(this.getServerCompleted, value)));
        }
        remove {
            this.getServerCompleted = ((GetServerCompletedEventHandler)(global::System.Delegate.Remove(this.getServerCompleted, value)));
        }
    }
    
    /// <summary>
    /// This event and the table variant below keep separate handler lists. Code that needs both
    /// outcomes must subscribe to each one.
    /// </summary>
    public event SendAllMailCompletedEventHandler SendAllMailCompleted {
        add {
            this.sendAllMailHandler = ((SendAllMailCompletedEventHandler)(global::System.Delegate.Combine(this.sendAllMailHandler, value)));
        }
        remove {
            this.sendAllMailHandler = ((SendAllMailCompletedEventHandler)(global::System.Delegate.Remove(this.sendAllMailHandler, value)));
        }
    }
    
    public event SendAllMail_WithTableCompletedEventHandler SendAllMail_WithTableCompleted {
        add {
            this.sendAllMailWithTableHandler = ((SendAllMail_WithTableCompletedEventHandler)(global::System.Delegate.Combine(this.sendAllMailWithTableHandler, value)));
        }
        remove {
            this.sendAllMailWithTableHandler = ((SendAllMail_WithTableCompletedEventHandler)(global::System.Delegate.Remove(this.sendAllMailWithTableHandler, value)));
        }
    }
    
    /// <summary>
    /// Removing a handler from inside its own callback is allowed. The removal creates a new list,
    /// and the list already being invoked finishes unchanged.
    /// </summary>
    public event AddAllMailsCompletedEventHandler AddAllMailsCompleted {
        add {
            this.addAllMailsHandler = ((AddAllMailsCompletedEventHandler)(global::System.Delegate.Combine(this.addAllMailsHandler, value)));
        }
        remove {
            this.addAllMailsHandler = ((AddAllMailsCompletedEventHandler)(global::System.Delegate.Remove(this.addAllMailsHandler, value)));
        }
    }
    
    /// <summary>
    /// The lowercase event name matches its delegate type. Because the backing field's name is
    /// unrelated to the event's name, any rename must update both accessors together.
    /// </summary>
    public event getClientCompletedEventHandler getClientCompleted {
        add {
            this.clientHandler = ((getClientCompletedEventHandler)(global::System.Delegate.Combine(this.clientHandler, value)));
        }
        remove {
            this.clientHandler = ((getClientCompletedEventHandler)(global::System.Delegate.Remove(this.clientHandler, value)));
        }
    }
    
    /// <summary>
    /// The field spelling differs in case from the event name. The compiler treats them as distinct
    /// identifiers, so the accessors must keep using this exact field.
    /// </summary>
    public event InsertbVATFeedBackCompletedEventHandler InsertbVATFeedBackCompleted {
        add {
            this.insertBvatFeedbackHandler = ((InsertbVATFeedBackCompletedEventHandler)(global::System.Delegate.Combine(this.insertBvatFeedbackHandler, value)));
        }
        remove {
            this.insertBvatFeedbackHandler = ((InsertbVATFeedBackCompletedEventHandler)(global::System.Delegate.Remove(this.insertBvatFeedbackHandler, value)));
        }
    }
    
    /// <summary>
    /// Adding another operation follows the same steps. Declare a delegate field, add an event here
    /// whose add and remove both use that field, and cast Combine and Remove to the event's
    /// delegate type.
    /// </summary>
    public event InsertDemoFeedbackCompletedEventHandler InsertDemoFeedbackCompleted {
        add {
            this.insertDemoFeedbackHandler = ((InsertDemoFeedbackCompletedEventHandler)(global::System.Delegate.Combine(this.insertDemoFeedbackHandler, value)));
        }
        remove {
            this.insertDemoFeedbackHandler = ((InsertDemoFeedbackCompletedEventHandler)(global::System.Delegate.Remove(this.insertDemoFeedbackHandler, value)));
        }
    }
}
}
