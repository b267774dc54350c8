using System;
using System.Runtime;
using System.Runtime.InteropServices;

namespace Inventor{
	/// <summary>Specifies the spacing of pattern elements.</summary>
	[Guid("587DE241-C961-4F0A-816D-F49ADF0EFF68")]
	public enum PatternSpacingTypeEnum
	{
		/// <summary>Type 33537 (0x8301)</summary>
		kDefault = 33537,
		/// <summary>Type 33538 (0x8302)</summary>
		kFitted = 33538,
		/// <summary>Type 33539 (0x8303)</summary>
		kFitToPathLength = 33539,
	}
}
