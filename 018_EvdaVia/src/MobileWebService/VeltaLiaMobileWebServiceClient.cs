/*
 * Wraps a WCF client for a mobile web service so that the channel's begin/end invoke pattern
 * becomes Task-returning methods. Each public operation packs its operation name and arguments
 * into an AsyncState<T> and passes it to ExecuteMethod, which starts the call through the private
 * channel's BeginMethod. When the call finishes, the channel invokes the state's AsyncCallback,
 * which stores the result or the exception, sets IsCompleted and pulses the state's lock.
 * ExecuteMethod waits on that lock on a thread-pool thread, then rethrows the stored exception or
 * returns the result. GetProjectGraph also links every node of the returned trees to its parent.
 */
namespace EvdaVia.MobileWebService
{
    using System;
    using System.ServiceModel;
    using System.ServiceModel.Channels;
    using System.Threading;
    using System.Threading.Tasks;

	using EvdaVia.DynamicObjects;

    public class VeltaLiaMobileWebServiceClient : ClientBase<IStudioMobileWebService>
    {
        /// <summary>
        /// Transport security means the endpoint must use HTTPS, which matches the scheme built in
        /// CreateServiceClient. The size limits are raised to Int32.MaxValue so that large
        /// responses are not rejected by the binding's smaller default quotas. Opening and closing
        /// may take one minute, while sending and receiving may each take ten minutes.
        /// </summary>
        private static System.ServiceModel.BasicHttpBinding CreateBinding()
        {
            BasicHttpBinding result = new BasicHttpBinding(BasicHttpSecurityMode.Transport);
            
            result.MaxReceivedMessageSize = Int32.MaxValue;
            result.MaxBufferSize = Int32.MaxValue;
            result.MaxBufferPoolSize = Int32.MaxValue;
            result.OpenTimeout = new TimeSpan(0, 1, 0);
            result.CloseTimeout = new TimeSpan(0, 1, 0);
            result.ReceiveTimeout = new TimeSpan(0, 10, 0);
            result.SendTimeout = new TimeSpan(0, 10, 0);
            
            return result;
        }

        /// <summary>
        /// One channel per client is shared by all calls, and each call carries its own AsyncState,
        /// so concurrent calls never share a lock or a result.
        /// </summary>
        private MobileWebServiceChannel Channel { get; }

        /// <summary>
        /// The argument becomes the host part of an HTTPS address with a fixed service path, so it
        /// must not contain a scheme or a path of its own.
        /// </summary>
        public static VeltaLiaMobileWebServiceClient CreateServiceClient(string serviceAddressAndPort)
        {
            return new VeltaLiaMobileWebServiceClient(CreateBinding(), new EndpointAddress($"https://{serviceAddressAndPort}/AldenorStudio/MobileWebService"));
        }

		/// <summary>
		/// Joins host and port with a colon, so ("host", 8443) becomes "host:8443" before the
		/// address is built.
		/// </summary>
		public static VeltaLiaMobileWebServiceClient CreateServiceClient(string serviceAddress, int port)
		{
			return CreateServiceClient($"{serviceAddress}:{port}");
		}

        /// <summary>
        /// The constructor is private, so instances come only from the factories, and the channel
        /// is built on this client so that it uses the same binding and endpoint.
        /// </summary>
        private VeltaLiaMobileWebServiceClient(Binding binding, EndpointAddress endpointAddress) : base(binding, endpointAddress)
        {
            this.Channel = new MobileWebServiceChannel(this);
        }

        public async Task<VeltaLiaMobileServiceResult> GetDataTableFromSql(string authKey, int userId, string sql, int customerAccountNumber)
        {
            // The operation name comes from nameof, so each public method name must equal the
            // contract operation name, and the argument array must follow the contract's parameter
            // order because it is passed positionally.
            return await this.ExecuteMethod(new AsyncState<VeltaLiaMobileServiceResult>(nameof(GetDataTableFromSql), new object[]{authKey, userId, sql, customerAccountNumber}, this.Channel));
        }

        public async Task<VeltaLiaMobileGlobalLoginResponse> GlobalLogin(string strEmailAddress, string strPassword, string deviceId, string devicePushId)
        {
            return await this.ExecuteMethod(new AsyncState<VeltaLiaMobileGlobalLoginResponse>(nameof(GlobalLogin), new object[]{strEmailAddress, strPassword, deviceId, devicePushId}, this.Channel));
        }

        public async Task<VeltaLiaMobileServiceResult> LocalLogin(int customerAccountNumber, string emailAddress, string password, string deviceId, string devicePushId)
        {
            return await this.ExecuteMethod(new AsyncState<VeltaLiaMobileServiceResult>(nameof(LocalLogin), new object[]{customerAccountNumber, emailAddress, password, deviceId, devicePushId}, this.Channel));
        }

        public async Task<VeltaLiaEmployeeGroupListContract> GetEmployeeGroups(int customerAccountNumber, int userId)
        {
            return await this.ExecuteMethod(new AsyncState<VeltaLiaEmployeeGroupListContract>(nameof(GetEmployeeGroups), new object[]{customerAccountNumber, userId}, this.Channel));
        }

        public async Task<string> LogMobileError(string strErrorId, DateTime dt, string strDeviceInfo, string strErrorMessage, string strDebugLog, string strExtraData, string strParseMethod)
        {
            return await this.ExecuteMethod(new AsyncState<string>(nameof(LogMobileError), new object[]{strErrorId, dt, strDeviceInfo, strErrorMessage, strDebugLog, strExtraData, strParseMethod}, this.Channel));
        }

        public async Task<VeltaLiaFileData> GetFile(int customerAccountNumber, int intFileId)
        {
            return await this.ExecuteMethod(new AsyncState<VeltaLiaFileData>(nameof(GetFile), new object[]{customerAccountNumber, intFileId}, this.Channel));
        }

        public async Task<VeltaLiaProjectListContract> GetProjectList(int customerAccountNumber, int userId)
        {
            return await this.ExecuteMethod(new AsyncState<VeltaLiaProjectListContract>(nameof(GetProjectList), new object[]{customerAccountNumber, userId}, this.Channel));
        }

        public async Task<VeltaLiaProjectGraphContract> GetProjectGraph(int customerAccountNumber, int userId, int projectId)
        {
            var result = await this.ExecuteMethod(new AsyncState<VeltaLiaProjectGraphContract>(nameof(GetProjectGraph), new object[]{customerAccountNumber, userId, projectId}, this.Channel));
            // Parent links are not part of the transferred data, so they are rebuilt here for both
            // trees before the result is returned.
            BuildParentChildRelationship(result.ProjectTreeRoot);
            BuildParentChildRelationship(result.NetworkTreeRoot);
            return result;
        }

        public async Task<VeltaLiaFileListContract> GetFileList(int customerAccountNumber, int userId, int projectId, int nodeId)
        {
            return await this.ExecuteMethod(new AsyncState<VeltaLiaFileListContract>(nameof(GetFileList), new object[]{customerAccountNumber, userId, projectId, nodeId}, this.Channel));
        }

        public async Task<VeltaLiaMobileServiceResult> ExecuteTzView(int customerAccountNumber, int userId, string viewName, VeltaLiaDynamicDataVariable viewParams)
        {
            return await this.ExecuteMethod(new AsyncState<VeltaLiaMobileServiceResult>(nameof(ExecuteTzView), new object[]{customerAccountNumber, userId, viewName, viewParams}, this.Channel));
        }

		/// <summary>
		/// Walks the tree depth-first and sets each child's Parent. A null root is ignored, but
		/// every visited node needs a non-null Children collection, and the recursion depth equals
		/// the tree depth.
		/// </summary>
		private static void BuildParentChildRelationship(VeltaLiaProjectGraphNodeContract parent)
		{
			if (parent != null)
			{
                foreach (var child in parent.Children)
				{
					child.Parent = parent;
					BuildParentChildRelationship(child);
				}
			}
		}

		/// <summary>
		/// Carries one call's operation name and arguments, its completion flag and its captured
		/// exception. Lock is the single monitor that the completion callback and the waiter in
		/// ExecuteMethod synchronise on.
		/// </summary>
		private class AsyncState
        {
            public string MethodName { get; }
            public object[] Args { get; }

            protected MobileWebServiceChannel Channel { get; }
            
            public Exception Exception { get; protected set; }

            public bool IsCompleted { get; protected set; }
            
            public object Lock { get; } = new object();

            public AsyncState(string methodName, object[] args, MobileWebServiceChannel channel)
            {
                this.MethodName = methodName;
                this.Args = args;
                this.Channel = channel;
            }

            /// <summary>
            /// Ends the call without reading a result. IsCompleted is set inside the lock before
            /// Pulse, so a waiter that checks the flag under the same lock either sees it as true
            /// or is already waiting when the pulse arrives.
            /// </summary>
            public virtual void AsyncCallback(IAsyncResult asyncResult)
            {
                lock (this.Lock)
                {
                    try
                    {
                        this.Channel.EndMethod(asyncResult);
                    }
                    catch (Exception e)
                    {
                        this.Exception = e;
                    }

                    this.IsCompleted = true;
                    Monitor.Pulse(this.Lock);
                }
            }
        }

        private class AsyncState<T> : AsyncState
        {
            public T Result { get; private set; }

            public AsyncState(string methodName, object[] args, MobileWebServiceChannel channel) : base(methodName, args, channel)
            {
            }

            public override void AsyncCallback(IAsyncResult asyncResult)
            {
                lock (this.Lock)
                {
                    try
                    {
                        // A fault or timeout raised by EndMethod is stored instead of thrown,
                        // because this callback runs on a channel thread and an exception there
                        // would never reach the caller.
                        this.Result = this.Channel.EndMethod<T>(asyncResult);
                    }
                    catch (Exception e)
                    {
                        this.Exception = e;
                    }

                    this.IsCompleted = true;
                    Monitor.Pulse(this.Lock);
                }
            }
        }

        private class MobileWebServiceChannel : ChannelBase<IStudioMobileWebService>
        {
            public MobileWebServiceChannel(VeltaLiaMobileWebServiceClient client) : base(client)
            {
            }

            /// <summary>
            /// The state is passed both as the callback target and as the AsyncState object, so
            /// EndMethod can recover the operation name and argument count from the IAsyncResult
            /// alone.
            /// </summary>
            public IAsyncResult BeginMethod(AsyncState state)
            {
                return base.BeginInvoke(state.MethodName, state.Args, state.AsyncCallback, state);
            }

            public void EndMethod(IAsyncResult asyncResult)
            {
                var state = (AsyncState)asyncResult.AsyncState;
                // EndInvoke expects an out-argument array sized to the operation's parameters, so
                // a fresh array of that length is passed and then discarded.
                base.EndInvoke(state.MethodName, new object[state.Args.Length], asyncResult);
            }

            public T EndMethod<T>(IAsyncResult asyncResult)
            {
                // The cast holds because the generic callback calls this overload with its own T,
                // so the state stored in the result is an AsyncState<T> of that same T.
                var state = (AsyncState<T>)asyncResult.AsyncState;
                return (T)base.EndInvoke(state.MethodName, new object[state.Args.Length], asyncResult);
            }
        }

        private async Task<T> ExecuteMethod<T>(AsyncState<T> asyncState)
        {
            // The returned IAsyncResult is ignored and completion is tracked only through the
            // state. If the callback has already run, IsCompleted is true and the loop below does
            // not wait.
            this.Channel.BeginMethod(asyncState);
            // The blocking wait runs on a pool thread so the caller's thread stays free, but that
            // pool thread stays blocked for the whole call, which can last up to the ten-minute
            // send and receive timeouts.
            await Task.Run(
                () =>
                {
                    lock (asyncState.Lock)
                    {
                        // The flag is checked again after each wake-up, so the loop exits only
                        // after the callback has actually finished.
                        while (!asyncState.IsCompleted)
                        {
                            Monitor.Wait(asyncState.Lock);
                        }
                    }
                }
            );

            if (asyncState.Exception != null)
            {
                throw asyncState.Exception;
            }

            return asyncState.Result;
        }
    }
}
