/*
 * Declares the mobile web service as a WCF contract built on the Begin/End asynchronous pattern.
 * Each Begin method starts a call and takes a callback plus caller state. The matching End method
 * is given the IAsyncResult and yields the typed reply. With AsyncPattern set, WCF treats each
 * pair as a single operation named without the Begin prefix, so only the Begin methods carry
 * OperationContract. Replies are the data contract types declared alongside.
 */
using System;
using System.ServiceModel;
using EvdaVia.DynamicObjects;

namespace EvdaVia.MobileWebService
{
    [ServiceContract]    
    public interface IStudioMobileWebService
    {
        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginGetDataTableFromSql(string authKey, int userId, string sql, int customerAccountNumber, AsyncCallback callback, object asyncState);
        VeltaLiaMobileServiceResult EndGetDataTableFromSql(IAsyncResult asyncResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginGlobalLogin(string strEmailAddress, string strPassword, string deviceId, string devicePushId, AsyncCallback callback, object asyncState);
        VeltaLiaMobileGlobalLoginResponse EndGlobalLogin(IAsyncResult asyncResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginLocalLogin(int customerAccountNumber, string emailAddress, string password, string deviceId, string devicePushId, AsyncCallback callback, object asyncState);
        VeltaLiaMobileServiceResult EndLocalLogin(IAsyncResult asyncResult);    
    
        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginGetEmployeeGroups(int customerAccountNumber, int userId, AsyncCallback callback, object asyncState);
        VeltaLiaEmployeeGroupListContract EndGetEmployeeGroups(IAsyncResult asyncResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginLogMobileError(string strErrorId, DateTime dt, string strDeviceInfo, string strErrorMessage, string strDebugLog, string strExtraData, string strParseMethod, AsyncCallback callback, object asyncState);
        string EndLogMobileError(IAsyncResult asyncResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginGetFile(int customerAccountNumber, int intFileId, AsyncCallback callback, object asyncState);
        VeltaLiaFileData EndGetFile(IAsyncResult asyncResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginGetProjectList(int customerAccountNumber, int userId, AsyncCallback callback, object asyncState);
        VeltaLiaProjectListContract EndGetProjectList(IAsyncResult asyncResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginGetProjectGraph(int customerAccountNumber, int userId, int projectId, AsyncCallback callback, object asyncState);
        VeltaLiaProjectGraphContract EndGetProjectGraph(IAsyncResult asyncResult);

        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginGetFileList(int customerAccountNumber, int userId, int projectId, int nodeId, AsyncCallback callback, object asyncState);
        VeltaLiaFileListContract EndGetFileList(IAsyncResult asyncResult);

        /// <summary>
        /// The parameters travel as a dynamic data variable, which serializes its class description
        /// together with the values. The receiving side therefore gets the property names and types
        /// as well as the data.
        /// </summary>
        [OperationContract(AsyncPattern = true)]
        IAsyncResult BeginExecuteTzView(int customerAccountNumber, int userId, string viewName, VeltaLiaDynamicDataVariable viewParams, AsyncCallback callback, object asyncState);
        VeltaLiaMobileServiceResult EndExecuteTzView(IAsyncResult asyncResult);
    }

    /// <summary>
    /// The values run NoError 0, Warning 1, Failure 2. Because NoError is 0, it is the default for
    /// any ErrorType field left unset.
    /// </summary>
    public enum ErrorType
    {
        NoError = 0,
        Warning,
        Failure
    }
}
