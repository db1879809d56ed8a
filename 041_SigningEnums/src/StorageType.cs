/*
 * Storage kind; Unknown is -1, Blob 0 and the default, Queue 1.
 */
using System.Collections.Generic;

namespace SigningEnums
{
    public enum StorageType
    {
        Unknown = -1,
        Blob = 0,
        Queue = 1,
    }
}
