/*
 * Declares two WCF contracts. The first imports files into the object tree or exports objects out
 * of it by file name. The second logs in, changes the password and logs out of an online session.
 */
using System.ServiceModel;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;
using MELSALIO.WorkStation.Automation.Interface.V190.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.V190
{
    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface IInterchange
    {
        [OperationContract]
        Result<string> Import(string fileName, ObjectPath target);

        [OperationContract]
        Result Export(string fileName, ObjectPath exportObject);
    }

    [ServiceContract]
    [MELSALIO.WorkStation.Automation.Interface.V0.Entities.Enumerations(Relaxed = true)]
    public interface IOnlineSession
    {
        /// <summary>
        /// Returns which LoginStatus outcome occurred. ChangePassword and Logout carry no address
        /// or user name, so the session they act on is not named in the call.
        /// </summary>
        [OperationContract]
        Result<LoginStatus> Login(Entities.CommunicationProtocol protocol, string ipAddress, string userName, string password,
            string domain, string secondaryPassword);

        [OperationContract]
        Result ChangePassword(string currentPassword, string newPassword);

        [OperationContract]
        Result Logout();
    }
}
