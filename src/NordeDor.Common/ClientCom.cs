/*
 * Holds the client's server connection settings, loaded from the registry under
 * SOFTWARE\NordeDor\ClientCom at construction and written back by Save. Every constructor calls a
 * StartupCode overload, which runs Read and then creates or adopts a NordeDorLog; the startup
 * switches are bit flags that can be combined. Property setters record changes in _Update, which
 * StartupCode clears after loading and Save clears after writing, so only edits made after
 * construction cause a registry write. Valid checks the values and leaves its reason in Message.
 */
using System;

namespace NordeDor.Common
{
	/// <summary>
	/// ClientCom contains code to read and write data that allows the client to communicate with the NordeDor Server.
	/// </summary>
	public class ClientCom
	{
		string strBaseKey = "SOFTWARE\\NordeDor";
		string strDataKey = "SOFTWARE\\NordeDor\\ClientCom";
		public NordeDorLog Log;
		/// <summary>
		/// Bit flags for nStartupSwitches, combined with |; e.g. DisablePurging | ReadRegOnly = 6.
		/// </summary>
		public const int DisableLogging = 1;
		public const int DisablePurging = 2;
        public const int ReadRegOnly = 4;
        /// <summary>
        /// Becomes true once a setter changes a value, and guards the registry write in Save.
        /// </summary>
        bool _Update;
        string _Server = "";
		string _ShortName = "";
		ushort _Port = 80;
		bool _SSL;
		bool _Logging;
		string _Message = "";
		int _ProxySetting;
		string _ProxyAddress = "";

        #region Constructors
		public ClientCom()
		{
			StartupCode("ClientCom",0);
		}

		public ClientCom(string strTitle)
		{
			StartupCode(strTitle,0);
		}

		public ClientCom(string strTitle, int nStartupSwitches)
		{
			StartupCode(strTitle,nStartupSwitches);
		}

		public ClientCom(NordeDorLog oLog)
		{
			StartupCode(oLog,0);
		}
		public ClientCom(NordeDorLog oLog, int nStartupSwitches)
		{
			StartupCode(oLog,nStartupSwitches);
		}

		public ClientCom(int nStartupSwitches)
		{
			StartupCode("ClientCom",nStartupSwitches);
		}
        #endregion
        #region STARTUP: StartupCode, Read
        void StartupCode(string strTitle,int nStartupSwitches)
		{
			bool DisablePurging = false;
			// With ReadRegOnly set, no log is created and Log stays null; the Logging setter
			// checks for that.
			if (nStartupSwitches != 0)
			{
                if ((nStartupSwitches & ClientCom.DisablePurging) != 0)
                    DisablePurging = true;
                Read(nStartupSwitches);
                if ((nStartupSwitches & ClientCom.ReadRegOnly) == 0)
                    this.Log = new NordeDorLog(this.Logging, strTitle, DisablePurging);
			}
			else
            {
                Read(nStartupSwitches);
                this.Log = new NordeDorLog(this.Logging, strTitle, DisablePurging);
			}
			// Read assigns through the setters, which flag changes, so the flag is cleared here
			// and freshly loaded values count as unchanged.
			this._Update = false;
		}

        /// <summary>
        /// Adopts the caller's log and pushes the registry's logging setting into it, so oLog must
        /// not be null.
        /// </summary>
        void StartupCode(NordeDorLog oLog, int nStartupSwitches)
		{
            Read(nStartupSwitches);
			this.Log = oLog;
            this.Log.Logging = this.Logging;
			this._Update = false;
		}

        void Read(int nStartupSwitches) {
			bool bLogging = false;
			// When DisableLogging is set, the Logging value is not read and stays false.
			if (nStartupSwitches != 0)
				if ((nStartupSwitches & ClientCom.DisableLogging) != 0)
					bLogging = true;
			HTTPRegistry.OpenKey(strBaseKey);
			HTTPRegistry.OpenKey(strDataKey);
			Server = HTTPRegistry.GetRegEntString("Server", strDataKey);
			ShortName = HTTPRegistry.GetRegEntString("ShortName", strDataKey);
			// Both values are stored as integers: Port is narrowed to 16 bits, and SSL is true for
			// any nonzero value.
			Port = Convert.ToUInt16(HTTPRegistry.GetRegEntInt("Port", strDataKey));
			SSL = Convert.ToBoolean(HTTPRegistry.GetRegEntInt("SSL", strDataKey));
			ProxySetting = HTTPRegistry.GetRegEntInt("ProxySetting", strDataKey);
			ProxyAddress = HTTPRegistry.GetRegEntString("ProxyAddress", strDataKey);
			if (!bLogging)
				this.Logging = Convert.ToBoolean(HTTPRegistry.GetRegEntInt("Logging", strDataKey));
		}
#endregion

        #region Properties: Version, MyNordeDorConnection, ConnectionString, Update, Server, ShortName, Port, SSL, Logging, InUse, Message
        public string Version 
        {
			get { return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(); }
        }

		public string MyNordeDorConnection 
		{
			get
			{
				string strConnect = "http";
				if (SSL)
					strConnect += "s";
				strConnect += "://" + Server;
				if (((SSL) && (Port != 443)) || ((!SSL) && (Port != 80)))
					strConnect += ":" + Port.ToString();
				strConnect += "/MyNordeDor/";
				return strConnect;
			}
		}

		public string ConnectionString 
		{
			get
			{
				string strConnect = "http";
				if (SSL)
					strConnect += "s";
				strConnect += "://" + Server;
				if (((SSL) && (Port != 443)) || ((!SSL) && (Port != 80)))
					strConnect += ":" + Port.ToString();
				strConnect += "/dysrv40/dysrv40.aspx";
				return strConnect;
			}
		}
		public bool Update 
        {
			get { return _Update; }
        }
		public string Server 
        {
			get { return _Server; }
			set 
			{
				if (_Server != value.Trim())
				{
					// The literal text "null" (after trimming) is stored as an empty string; a
					// value equal to the current one leaves _Update alone.
					if (value.Trim() == "null")
						_Server = string.Empty;
					else
						_Server = value.Trim();
					_Update = true;
				}
			}
		}

		public string ShortName 
		{
			get 
            { 
                return _ShortName; 
            }
			set 
			{ 
				if (_ShortName != value.Trim()) 
				{
					if (value.Trim() == "null")
						_ShortName = string.Empty;
					else
						_ShortName = value.Trim();
					_Update = true;
				} 
			}
		}

		[CLSCompliant(false)]
		public ushort Port 
		{
            get { return _Port; }
            set
            {
                if (value != _Port)
                {
                    // Zero is never stored: setting 0 stores 443 when SSL is on and 80 otherwise.
                    if ((_Port == 0) || (value == 0))
                    {
                        if (_SSL)
                            _Port = 443;
                        else
                            _Port = 80;
                    }
                    else
                        _Port = value;
                    _Update = true;
                }
            }
		}

		public bool SSL 
		{
            get { return _SSL; }
            set
            {
                if (value != _SSL)
                {
                    _Update = true;
                    _SSL = value;
                }
            }
        }

        //	Allow or disallow the client to create the log file.
        //   Returns true if logging is enabled; returns false if disabled.
        public bool Logging
        {
            get { return _Logging; }
            set
            {
                if (value != _Logging)
                {
                    _Update = true;
                    _Logging = value;
                    if (this.Log != null)
                        this.Log.Logging = _Logging;
                }
            }
        }

        public bool InUse {
			get
			{
                // Read from the registry on every access; Save writes the "Set" value as 1.
                return Convert.ToBoolean(HTTPRegistry.GetRegEntInt("Set", strDataKey));
			}
		}

		public string Message 
		{
			get { return _Message; }
		}
#endregion

        #region Functions: Save, Valid, IsEqualTo
        //	Save all values to the Registry.  Returns true if the values are valid.
        public bool Save()
		{
			if (Valid())
			{
				// Valid settings with no pending changes return true without touching the
				// registry.
				if (_Update)
				{
					HTTPRegistry.SetRegEnt("Server", _Server, strDataKey);
					HTTPRegistry.SetRegEnt("ShortName", _ShortName, strDataKey);
					HTTPRegistry.SetRegEnt("Port", Convert.ToInt32(_Port), strDataKey);
					HTTPRegistry.SetRegEnt("SSL", Convert.ToInt32(_SSL), strDataKey);
					HTTPRegistry.SetRegEnt("Logging", Convert.ToInt32(_Logging), strDataKey);
					HTTPRegistry.SetRegEnt("Set", 1, strDataKey);
					HTTPRegistry.SetRegEnt("ProxyAddress", _ProxyAddress, strDataKey);
					HTTPRegistry.SetRegEnt("ProxySetting", _ProxySetting, strDataKey);
					_Update = false;
				}
                return true;
			}
            else
                return false;
		}

		public bool Valid()
		{
			if (_Server == "")
			{
				_Message = "No Server Name or IP Address";
				return false;
			}
			else if (_Port == 0)
			{
				_Message = "Port must be a number between 1 and 65535";
				return false;
			}
			else if ((_ProxySetting == 2) && (_ProxyAddress.Length < 4))
			{
				_Message = "You must enter a valid URL for your proxy server.";
				return false;
			}

			_Message = "";
			return true;
		}

		public bool IsEqualTo(ClientCom o)
		{
			// The proxy setting and address are not part of this comparison.
			if ((_Logging != o._Logging) || (_Port != o._Port) || (_Server != o._Server) || (_ShortName != o._ShortName) || (_SSL != o._SSL))
				return false;
			return true;
		}
#endregion

        #region Proxy Setting: ProxySetting, ProxyAddress
        //Setting for proxy server.
        public int ProxySetting {
			get 
			{
				return _ProxySetting;
			}
			set 
			{
				// Any assignment flags a change, even one equal to the current value; any value
				// other than 2 clears the address.
				_Update = true;
				_ProxySetting = value;
				if (_ProxySetting != 2)
					_ProxyAddress = "";
			}
		}

        public string ProxyAddress {
            get { return _ProxyAddress; }
            set
            {
                // Same trimming and "null" handling as Server, but it always flags a change.
                if (value.Trim() == "null")
                    _ProxyAddress = string.Empty;
                else
                    _ProxyAddress = value.Trim();
                _Update = true;
            }
        }
        #endregion
    }
}
