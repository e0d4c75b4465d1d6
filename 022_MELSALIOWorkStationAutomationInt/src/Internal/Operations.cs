/*
 * Bit flags for ticket crypto: the low bits pick the operation, and bits 8 to 15 (ForcingMask)
 * restrict which algorithms may run.
 */
using System;

namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    [Flags]
    internal enum Operations : uint
    {
        Encrypt = 1,
        Decrypt = 2,
        GenerateKey = 4,
        ForceAes = 1 << 8,
        ForceRijndael = 1 << 9,
        ForceDes = 1 << 10,
        ForceClearText = 1 << 11,
        ForceRc2 = 1 << 12,
        ForcingMask = 0xFF00
    }
}
