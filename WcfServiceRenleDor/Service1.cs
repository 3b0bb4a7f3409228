/*
 * Implements the contract by forwarding each action call to a delegate field that outside code
 * must assign. Single-instance mode keeps one object, so those assignments serve every client.
 */
using System;
using System.Linq;
using System.ServiceModel;
using System.Security;
using System.Security.Permissions;

namespace WcfServiceRenleDor
{
    [ServiceBehavior(InstanceContextMode=InstanceContextMode.Single)]
    public class Service1 : IService1
    {

        public DelegateVScrollPrint vScrollPrintDelegate;
        public DelegateWordActions wordActionsDelegate;
        public DelegateSetCalc setCalcDelegate;

        public void VScrollPrint()
        {
            // Throws NullReferenceException if the field is still unassigned.
            vScrollPrintDelegate();
        }

        public void WordActions()
        {
            wordActionsDelegate();
        }

        public void SetCalc()
        {
            setCalcDelegate();
        }

        public Boolean CheckVSTO()
        {
            return true;
        }

    }
}
