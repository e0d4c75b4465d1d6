/*
 * Names four protocol choices: none, TCP, HTTP and HTTPS.
 */
namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    public enum CommunicationProtocol
    {
        /// <summary>
        /// Value zero, so the default for unset fields.
        /// </summary>
        None,
        Tcp,
        Http,
        Https
    }
}
