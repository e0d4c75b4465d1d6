namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    using System;

    /// <summary>
    /// Options for Encrypt/Decrpt and crypto key generation operations.
    /// </summary>
    [Flags]
    internal enum Operation : uint
    {
        Encrypt = 1,
        Decrypt = 2,
        GenerateKey = 4,
        ForceAes = 256,
        ForceRijndael = 512,
        ForceDes = 1024,
        ForceClearText = 2048,
        ForceRc2 = 4096,
        /// <summary>
        /// 65280 is 0xFF00, bits 8 to 15, which covers every Force flag and leaves the low
        /// operation bits outside the mask.
        /// </summary>
        ForcingMask = 65280
    }
}
