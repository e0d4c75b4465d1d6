/*
 * Defines the enumerations used by the online-session contract: the connection protocol passed to
 * a login and the login outcome it returns.
 */
namespace MELSALIO.WorkStation.Automation.Interface.V190.Entities
{
    #region Enums

    public enum CommunicationProtocol
    {
        None = 0,
        Http,
        Https
    }

    public enum LoginStatus
    {
        None = 0,
        LoggedInWithFirstPassword,
        LoggedInWithSecondaryPassword,
        ChangedPasswordToSecondary
    }

    #endregion

}
