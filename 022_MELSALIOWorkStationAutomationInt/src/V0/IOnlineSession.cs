namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with online sessions.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IOnlineSession
    {
        /// <summary>
        /// Opens an online connection using WorkPlace. Performs backup/restore works when launched from an offline project.
        /// </summary>
        /// <param name="ipAddress">The PlantCommander target ip address</param>
        /// <param name="userName">The user name</param>
        /// <param name="password">The password</param>
        /// <param name="domain">The domain name</param>
        [OperationContract]
        Result Login(string ipAddress, string userName, string password, string domain);

        /// <summary>
        /// Closes the online connection.
        /// </summary>
        [OperationContract]
        Result Logout();
    }
}
