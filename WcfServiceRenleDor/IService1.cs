/*
 * Declares a WCF contract of three parameterless actions and one boolean check, with delegate
 * types matching the actions.
 */
using System;
using System.ServiceModel;

namespace WcfServiceRenleDor
{
    /// <summary>
    /// Each delegate matches one void, parameterless operation below.
    /// </summary>
    public delegate void DelegateVScrollPrint();
    public delegate void DelegateWordActions();
    public delegate void DelegateSetCalc();

    [ServiceContract]
    public interface IService1
    {

        [OperationContract]
        void VScrollPrint();

        [OperationContract]
        void WordActions();

        [OperationContract]
        void SetCalc();

        [OperationContract]
        Boolean CheckVSTO();

    }

}
