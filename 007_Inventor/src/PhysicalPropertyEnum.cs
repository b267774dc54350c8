using System;
using System.Runtime;
using System.Runtime.InteropServices;

namespace Inventor{
	/// <summary>Specifies the physical properties</summary>
	[Guid("5158B104-2303-410D-9CD5-E0268B138783")]
	public enum PhysicalPropertyEnum
	{
		/// <summary>Type 72449 (0x11b01)</summary>
		kPhysicalModelMass = 72449,
		/// <summary>Type 72450 (0x11b02)</summary>
		kPhysicalModelArea = 72450,
		/// <summary>Type 72451 (0x11b03)</summary>
		kPhysicalModelVolume = 72451,
		/// <summary>Type 72452 (0x11b04)</summary>
		kPhysicalModelDensity = 72452,
	}
}
