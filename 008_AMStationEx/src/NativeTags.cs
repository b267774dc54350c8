/*
 * Builds managed copies of the drawing's tags. CAssetsRoot steps through the native storage's
 * entry array and makes one CTagObject for each entry, and CAssetsCollection enumerates the list
 * that results.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using FenveTor.InnoCielo.Interop.ICTagExtractor;

// The drawing's tags, read from the native tag storage.

public partial class CTagObject
{
	/// <summary>
	/// new string(char*) reads up to the terminating zero. A null property-name pointer becomes a
	/// null string, but every other string pointer is read without a check.
	/// </summary>
	public unsafe CTagObject(CAssetDialogImpl* pLinker, CTagEntryBase* pTagEntry, bool fCanModify)
	{
		m_pLinker = pLinker;
		m_pTagEntry = pTagEntry;
		m_fCanModify = fCanModify;
		m_i64ObjID = pTagEntry->m_i64ObjID;
		m_psTagPropName = (pTagEntry->m_pwcTagPropName != null) ? new string(pTagEntry->m_pwcTagPropName) : null;
		m_psTagValue = new string(pTagEntry->m_pwcTagValue);
		m_psTagType = new string(pTagEntry->m_pwcTagType);
		m_psCoordinateX = new string(pTagEntry->m_pwcCoordinateX);
		m_psCoordinateY = new string(pTagEntry->m_pwcCoordinateY);
		m_psLayerName = new string(pTagEntry->m_pwcLayerName);
		m_psTypeDispName = new string(pTagEntry->m_pwcTypeDispName);
	}

	// Zooming is the CAD program's own call, asked for the object's handle.
	public virtual void Zoom()
	{
		// "X" formats the ID as uppercase hexadecimal, so 255 becomes "FF".
		CadCalls.Record("Zoom " + m_i64ObjID.ToString("X"));
	}
}

public partial class CAssetsCollection
{
	public virtual IEnumerator GetEnumerator()
	{
		// A null list gives an empty enumeration instead of an exception.
		return (m_pTagList ?? new List<CTagObject>()).GetEnumerator();
	}
}

namespace AMStationEx
{
	public partial class CAssetsRoot
	{
		private CAssetsCollection m_pAssetsCollection;

		private bool m_fCanModify;

		public unsafe CAssetsRoot(CAssetDialogImpl* pLinker, CTagStorageBase* pcTagStorage)
		{
			// Any nonzero native flag counts as true.
			m_fCanModify = pcTagStorage->m_fCanModify != 0;
			m_pAssetsCollection = new CAssetsCollection { m_fCanModify = m_fCanModify, m_pTagList = new List<CTagObject>() };
			for (int i = 0; i < pcTagStorage->m_nCount; i++)
			{
				// Adding i to the pointer steps by the size of a whole CTagEntryBase. A count of
				// zero or less gives an empty list.
				m_pAssetsCollection.m_pTagList.Add(new CTagObject(pLinker, pcTagStorage->m_pEntries + i, m_fCanModify));
			}
		}
	}
}
