namespace MELSALIO.WorkStation.Automation.Interface.V0
{
    using System.ServiceModel;

    using V0.Entities;

    /// <summary>
    /// Operations provided by an IAutomationServer for working with online sessions.
    /// </summary>
    [ServiceContract]
    [Enumerations(Relaxed = true)]
    public interface IPcsSession
    {
        /// <summary>
        /// Opens project using WorkPlace.
        /// </summary>
        /// <param name="ipAddress">The PlantCommander target ip address</param>
        /// <param name="userName">The user name</param>
        /// <param name="password">The password</param>
        /// <param name="projectName">The project name</param>
        [OperationContract]
        Result OpenProject(string ipAddress, string userName, string password, string projectName);

        /// <summary>
        /// Closes an open project.
        /// </summary>
        [OperationContract]
        Result CloseProject();                    
    }
}
