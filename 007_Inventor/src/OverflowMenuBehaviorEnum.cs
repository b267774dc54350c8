/*
 * Names three overflow menu styles with consecutive values. The COM side receives the raw integer,
 * so these values must not change.
 */
using System;
using System.Runtime.InteropServices;

namespace Inventor
{
    [Guid("BBA03839-1425-4E51-9EBB-498CEB119AF3")]
    public enum OverflowMenuBehaviorEnum
    {
        kFullOverflowMenu = 97793,
        kRadialOnlyOverflowMenu = 97794,
        kShortOverflowMenu = 97795
    }
}
