using System;
using System.ComponentModel;

namespace Briderix.CalriTo.Zip
{
	/// <summary>
	/// The licence provider of <see cref="Archive"/>. A licence is granted only in design-time
	/// usage (as in a form designer); at run time no licence exists, so the check refuses.
	/// </summary>
	public class ArchiveLicenseProvider : LicenseProvider
	{
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			if (context != null && context.UsageMode == LicenseUsageMode.Designtime)
			{
				return new DesigntimeLicense(type);
			}
			if (allowExceptions)
			{
				throw new LicenseException(type, instance, "No run-time licence is available for " + type.FullName + ".");
			}
			return null;
		}

		private class DesigntimeLicense : License
		{
			private Type type;

			public DesigntimeLicense(Type type)
			{
				this.type = type;
			}

			// A design-time licence carries no key.
			public override string LicenseKey
			{
				get { return ""; }
			}

			public override void Dispose()
			{
				type = null;
			}
		}
	}
}
