using System;
using System.Runtime;
using System.Runtime.InteropServices;

namespace Inventor{
	/// <summary>Specifies the orientation of pattern elements.</summary>
	[Guid("61AF64DC-5465-42CB-93CC-1F34BF26E3BC")]
	public enum PatternOrientationEnum
	{
		/// <summary>Type 33793 (0x8401)</summary>
		kIdentical = 33793,
		/// <summary>Type 33794 (0x8402)</summary>
		kAdjustToDirection1  = 33794,
		/// <summary>Type 33795 (0x8403)</summary>
		kAdjustToDirection2  = 33795,
	}
}
