/*
 * Names page orientations with the consecutive values 10241 to 10243. The default orientation is
 * its own member rather than zero.
 */
using System;
using System.Runtime.InteropServices;

namespace Inventor
{
	[Guid("D88801EB-263B-11D4-B7A8-0060B0F159EF")]
	public enum PageOrientationTypeEnum
	{
		kDefaultPageOrientation = 10241,
		kLandscapePageOrientation = 10242,
		kPortraitPageOrientation = 10243
	}
}
