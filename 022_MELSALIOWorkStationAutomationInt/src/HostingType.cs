namespace MELSALIO.WorkStation.Automation.Interface
{
    /// <summary>
    /// Specifies how (and if) a workstation automation interface is hosted. The different types of hosting are useful in test environments 
    /// where it may be a cost trading between speed and the capability of capturing failures.
    /// </summary>
    /// <remarks>
    /// <see cref="InProcCurrentAppDomain"/> will host the interface in the current application domain with the minor risk of affecting the 
    /// running application in case of a failure in the interface.
    /// <para/>
    /// <see cref="InProcOwnAppDomain"/> will host the interface in its own application domain but still in the same process as the running 
    /// application. This will isolate the workstation automation interface due to the minor performance loss.
    /// <para/>
    /// <see cref="OutProcPipe"/> will host the interface in a separate application process communicating with a WCF interface over named-pipes. 
    /// This will totally isolate the interface in a cost of performance and may need additional configuration to work.
    /// <para/>
    /// It is up to the developer to decide what is suitable. For test environments it is taken for granted that 
    /// <see cref="InProcCurrentAppDomain"/> is the fastest way to find errors in the using application. 
    /// When the application is to be tested in a production environment it is taken for granted that <see cref="InProcOwnAppDomain"/> 
    /// should be the safest way to hosting the interface but still be fast enough in most circumstances.
    /// </remarks>

    public enum HostingType
    {
        /// <summary>
        /// Reserved to some very special use cases.
        /// </summary>
        None = 0,
        /// <summary>
        /// Will host the interface in the current application domain with the minor risk of affecting the 
        /// running application in case of a failure in the interface.
        /// </summary>
        InProcCurrentAppDomain,
        /// <summary>
        /// Will host the interface in its own application domain but still in the same process as the running 
        /// application. This will isolate the workstation automation interface due to the minor performance loss.
        /// </summary>
        InProcOwnAppDomain,
        /// <summary>
        /// Will host the interface in a separate application process communicating with a WCF interface over named-pipes. 
        /// This will totally isolate the interface in a cost of performance and may need additional configuration to work.
        /// </summary>
        OutProcPipe,
        /// <summary>
        /// Communication over Transmission Control Protocol (IP).
        /// </summary>
        OutProcTcp,
        /// <summary>
        /// Communication over Hypertext Transfer Protocol (IP).
        /// </summary>
        OutProcHttp
    }
}
