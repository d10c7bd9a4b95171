using System;
using System.Linq;

using NordeDor.Common;
using NordeDor.Communication;

namespace NordeDor.ElviLio
{
	/// <summary>
	/// All state is static, so there is exactly one server link per process and every caller shares
	/// it.
	/// </summary>
	public class ServerConnection
	{
        /// <summary>
        /// Online is derived from this field alone, so a null here means offline whatever the other
        /// fields hold.
        /// </summary>
        private static NordeDor.Communication.MessageClass m_srv = null;
        /// <summary>
        /// Guid.Empty marks "no client id", both before the first connection and after
        /// Disconnected.
        /// </summary>
        private static System.Guid m_nodeID = System.Guid.Empty;
        private static NordeDor.Common.UserInfo m_user = null;
        [Obsolete] private static NordeDor.Common.ClientCom m_com = null;
        private static NordeDor.Common.NordeDorSettings m_dkSet = null;

        /// <summary>
        /// Retrieves if the client is conntected to a server.
        /// </summary>
        public static bool Online { get { return m_srv != null; } }

        /// <summary>
        /// Retrieves the MessageClass used to connect to the server.
        /// </summary>
        public static MessageClass srv { get { return m_srv; } }

        /// <summary>
        /// Retrieves the ID of the connected client.
        /// </summary>
        public static Guid NodeID { get { return m_nodeID; } }

        /// <summary>
        /// Retrieves UserInfo about the currently logged in user.
        /// </summary>
        public static UserInfo User { get { return m_user; } }

        /// <summary>
        /// Retrieves the ClientCom used to communicate with the server (obsolete).
        /// </summary>
        [Obsolete]
        public static ClientCom CCom { get { return m_com; } }

        /// <summary>
        /// Retrieves settings stored as NordeDor.Common.NordeDorSettings
        /// </summary>
        public static NordeDorSettings DKSet { get { return m_dkSet; } }

        /// <summary>
        /// Assigns the Message Class and the Node ID for this connection.
        /// </summary>
        /// <param name="mc">MessageClass that is connected to a server</param>
        /// <param name="nodeID">Guid of the client</param>
        public static void SetServerConnection(MessageClass mc, Guid nodeID) 
        {
            // Passing null for the user replaces any previously stored user, so this overload also
            // signs the user out.
            ServerConnection.SetServerConnection(mc, nodeID, null);
        }
        /// <summary>
        /// Assigns the Message Class, the Node ID, and the User Info for this connection.
        /// </summary>
        /// <param name="mc">MessageClass that is connected to a server</param>
        /// <param name="nodeID">Guid if the client</param>
        /// <param name="user">UserInfo of the logged in user</param>
        public static void SetServerConnection(MessageClass mc, Guid nodeID, UserInfo user) 
        {
            // The three fields are assigned one by one with no lock, so a reader on another thread
            // may briefly see a new channel paired with the old node id or user.
            m_srv = mc;
            m_nodeID = nodeID;
            m_user = user;
        }

        /// <summary>
        /// Assigns the NordeDorSettings for this connection.
        /// </summary>
        /// <param name="set">NordeDor.Common.NordeDorSettings contains settings that may differ between client and server</param>
        public static void SetNordeDorSettings(NordeDorSettings set)
        {
            m_dkSet = set;
        }

        /// <summary>
        /// Assigns a ClientCom (obsolete).
        /// </summary>
        /// <param name="com">NordeDor.Common.ClientCom that is used to communicate with the server</param>
        [Obsolete]
        public static void SetClientCom(ClientCom com)
        {
            m_com = com;
        }

        /// <summary>
        /// Disconnects the client from the server.
        /// </summary>
        public static void Disconnected()
        {
            // Only the channel and node id are cleared; the user, settings and ClientCom keep
            // their values, so a later SetServerConnection call is what replaces the user.
            m_srv = null;
            m_nodeID = Guid.Empty;
        }
	}
}
