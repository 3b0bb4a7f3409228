/*
 * Declares the WCF service contract that clients reach through a generated proxy. Each member is a
 * request-reply operation whose arguments and results are primitives, strings, arrays or a list,
 * so values are serialized and copied across the channel. Pairs such as getBaseV and setBaseV
 * share a value only if the same service instance handles both calls.
 */
using System.Collections.Generic;
using System.ServiceModel;

namespace FenviLio
{
    /// <summary>
    /// With SessionMode.Allowed, a session is used only when the binding supports one. Whether a
    /// value set by one call is visible to the next therefore depends on the binding and on the
    /// service's instancing, not on this contract.
    /// </summary>
    [ServiceContract(SessionMode = SessionMode.Allowed)]
    public interface IBVe3Class
    {
        /// <summary>
        /// The method name becomes the wire operation name, so renaming or overloading a member
        /// breaks existing clients unless an explicit Name is given.
        /// </summary>
        [OperationContract]
        string WelComeMessage(string name);
        [OperationContract]
        bool AutorizeBve();
        [OperationContract]
        int method(string val1);
        [OperationContract]
        int state1(int val1);
        [OperationContract]
        bool IsAuthorised();
        [OperationContract]
        bool StartMe();
        [OperationContract]
        float[] Fetch();
        [OperationContract]
        int[] GetCatArray();
        [OperationContract]
        bool CalculateAH(float A, float H);
        [OperationContract]
        bool CalculateA(float A);
        [OperationContract]
        bool CalculateUKSd(bool UKSd);
        /// <summary>
        /// Void operations here are not one-way, so the caller still blocks until the service
        /// replies, and a service fault surfaces at the caller.
        /// </summary>
        [OperationContract]
        void SetSiteID(string SiteID, bool UKSd, int TopogMode);
        [OperationContract]
        int GetIntegerValue(string DefText);
        [OperationContract]
        bool GetBooleanValue(string DefText);
        [OperationContract]
        float GetSingleValue(string DefText);
        [OperationContract]
        int SiteRange();
        [OperationContract]
        string GetStringValue(string DefText);
        [OperationContract]
        float GetArrayValue(string DefText, short K);
        [OperationContract]
        float GetInTown(short K);
        [OperationContract]
        float GetToSea(short K);
        /// <summary>
        /// Proxies generated with default settings usually expose this List&lt;float&gt; as a float
        /// array, because collections are serialized like arrays.
        /// </summary>
        [OperationContract]
        List<float> GetSingleList(string DefText);
        [OperationContract]
        bool LoadSite(string SiteID);
        [OperationContract]
        bool SaveSite(string SiteID);
        [OperationContract]
        bool setDefaultSite();
        [OperationContract]
        void SiteAltitude(float sa);
        [OperationContract]
        void ShFile(string file);
        [OperationContract]
        void Title(string title);
        [OperationContract]
        void DGmode(bool dgm);
        [OperationContract]
        int getEuroCodeNA();
        [OperationContract]
        void setEuroCodeNA(int ECNA);
        [OperationContract]
        float getBaseV();
        [OperationContract]
        void setBaseV(float bv);
        [OperationContract]
        void UKSd(bool uksd);
        [OperationContract]
        void BrowseMap(int bm);
        [OperationContract]
        void TopogMode(int tm);
        /// <summary>
        /// One round trip carries values that UKSd, TopogMode, BrowseMap, setBaseV and SiteAltitude
        /// each carry separately.
        /// </summary>
        [OperationContract]
        void SetBasicData(int Season, int StartMonth, bool Obstructions, float risk, int BrowseMap, bool UKSd, int TopogMode,
      float mBaseV, float SiteAltitude);
        [OperationContract]
        int GBSite();
        [OperationContract]
        int BuildSite(string SiteID);
        [OperationContract]
        void SetNewSite(string SiteID, bool ManualWiz);
        [OperationContract]
        void setFetch(int I, int J, float A);
        [OperationContract]
        void setCat(int I, int J, int A);
        [OperationContract]
        void setFetchArray(float[] A);
        [OperationContract]
        void setCatArray(int[] A);
        [OperationContract]
        void setObsHt(int I, float A);
        [OperationContract]
        void setObsSep(int I, float A);
        [OperationContract]
        void setFromGrid3(int K, float A1, float A2, float A3, float A4, float A5);
        [OperationContract]
        int getDesignCode();
        [OperationContract]
        void setDesignCode(int dc);
        [OperationContract]
        string ECNAName();
    }
}
