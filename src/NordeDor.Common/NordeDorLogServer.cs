// DO NOT CHANGE THIS FILE BY HAND!!! IT IS MACHINE GENERATED!!!

namespace NordeDor.Common
{
	using System.Diagnostics;
	using System.Web.Services;
	using System.ComponentModel;
	using System.Web.Services.Protocols;
	using System;
	using System.Xml.Serialization;

    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="NordeDorLogServerSoap", Namespace="http://diag.nordedor.com/")]
    public class NordeDorLogServer : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private System.Threading.SendOrPostCallback NordeDorLogOperationCompleted;
        
        private System.Threading.SendOrPostCallback NordeDorMessageOperationCompleted;
        
        /// <remarks/>
        public NordeDorLogServer() {
            NordeDorSettings settings = NordeDorSettings.Load();
            this.Url = settings.LogServiceUrl;
            if ( settings.ProxySetting == NordeDorSettings.PROXY_CONFIG.NORDEDOR_PROXY )
            {
                this.Proxy = new System.Net.WebProxy(settings.ProxyAddress);
                this.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                Log.WriteFormatted("ProxyAddress: ", this.Proxy.GetProxy(new Uri(this.Url)).ToString());
            }
            else if ( settings.ProxySetting == NordeDorSettings.PROXY_CONFIG.AUTO )
            {
                // check for outgoing proxy settings
                bool bProxyFound = false;
                try
                {
                    if ( this.Proxy == null )
                    {
                        this.Proxy = System.Net.WebRequest.DefaultWebProxy;
                    }

                    if (this.Proxy != null && this.Proxy.GetProxy(new Uri(this.Url)).ToString() != this.Url)
                    {
                        bProxyFound = true;
                    }
                }
                catch ( Exception e )
                {
                    Log.WriteFormatted("Auto Proxy Lookup Failed", e.Message);

                }
            
               
                if ( bProxyFound )
                {
                    Log.WriteFormatted("PROXY INFO", "Auto Proxy Found");
                    Log.WriteFormatted("PROXY:", this.Proxy.GetProxy(new Uri(this.Url)).ToString());
                    this.Proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                }
            }
        }
        
      
        /// <remarks/>
        public event NordeDorLogCompletedEventHandler NordeDorLogCompleted;

        /// <remarks/>
        public event NordeDorMessageCompletedEventHandler NordeDorMessageCompleted;

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://diag.nordedor.com/NordeDorLog", RequestNamespace="http://diag.nordedor.com/", ResponseNamespace="http://diag.nordedor.com/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string NordeDorLog(string sLogMessage) {
            object[] results = this.Invoke("NordeDorLog", new object[] {
                        sLogMessage});
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginNordeDorLog(string sLogMessage, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("NordeDorLog", new object[] {
                        sLogMessage}, callback, asyncState);
        }
        
        /// <remarks/>
        public string EndNordeDorLog(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void NordeDorLogAsync(string sLogMessage) {
            this.NordeDorLogAsync(sLogMessage, null);
        }
        
        /// <remarks/>
        public void NordeDorLogAsync(string sLogMessage, object userState) {
            if ((this.NordeDorLogOperationCompleted == null)) {
                this.NordeDorLogOperationCompleted = new System.Threading.SendOrPostCallback(this.OnNordeDorLogOperationCompleted);
            }
            this.InvokeAsync("NordeDorLog", new object[] {
                        sLogMessage}, this.NordeDorLogOperationCompleted, userState);
        }
        
        private void OnNordeDorLogOperationCompleted(object arg) {
            if ((this.NordeDorLogCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.NordeDorLogCompleted(this, new NordeDorLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://diag.nordedor.com/NordeDorMessage", RequestNamespace="http://diag.nordedor.com/", ResponseNamespace="http://diag.nordedor.com/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string NordeDorMessage(string sMessage) {
            object[] results = this.Invoke("NordeDorMessage", new object[] {
                        sMessage});
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginNordeDorMessage(string sMessage, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("NordeDorMessage", new object[] {
                        sMessage}, callback, asyncState);
        }
        
        /// <remarks/>
        public string EndNordeDorMessage(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void NordeDorMessageAsync(string sMessage) {
            this.NordeDorMessageAsync(sMessage, null);
        }
        
        /// <remarks/>
        public void NordeDorMessageAsync(string sMessage, object userState) {
            if ((this.NordeDorMessageOperationCompleted == null)) {
                this.NordeDorMessageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnNordeDorMessageOperationCompleted);
            }
            this.InvokeAsync("NordeDorMessage", new object[] {
                        sMessage}, this.NordeDorMessageOperationCompleted, userState);
        }
        
        private void OnNordeDorMessageOperationCompleted(object arg) {
            if ((this.NordeDorMessageCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.NordeDorMessageCompleted(this, new NordeDorMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
    }
}
