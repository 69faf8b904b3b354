/*
 * Holds a section's type, size and version number as three integers, all set together by the
 * constructor and each readable and replaceable on its own through its property.
 */
namespace TXD
{
	public class SectionHeader
	{
		#region Class Methods
			public SectionHeader(int sectionType, int sectionSize, int versionNumber)
			{
				this.sectionType = sectionType;
				this.sectionSize = sectionSize;
				this.versionNumber = versionNumber;
			}
		#endregion

		#region Class Properties
			public int SectionType { get { return sectionType; } set { sectionType = value; } }
			public int SectionSize { get { return sectionSize; } set { sectionSize = value; } }
			public int VersionNumber { get { return versionNumber; } set { versionNumber = value; } }
		#endregion

		#region Class Members
			private int sectionType;
			private int sectionSize;
			private int versionNumber;
		#endregion
	}
}
