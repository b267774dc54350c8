/*
 * Lists the two ways an over-constrained dimension can be handled. A zero-initialized value
 * matches neither member.
 */
using System;
using System.Runtime.InteropServices;

namespace Inventor
{
	[Guid("009091C8-BA00-4B99-A540-400BE02AE43A")]
	public enum OverConstrainedDimensionBehaviorEnum
	{
		kApplyDrivenDimension = 50689,
		kWarnOfOverConstrainedCondition = 50690
	}
}
