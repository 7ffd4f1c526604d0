/*
 * License provider for Table. At runtime a saved key yields a license built from it, and the key
 * is also stored on the Table instance. Otherwise it tries to load a key, saves any key found into
 * the context, and returns a license built from null.
 */
using System;
using System.ComponentModel;
using System.Security;
using System.Text;
using System.Web.UI;
using nsoftware.core;
namespace nsoftware.InAzure {
internal class TableExtraValues:LicenseProvider {
  public override License GetLicense(LicenseContext context, Type type,
      object instance, bool allowExceptions) {
    int ret_code =  0;
    CoreLicense lic = null;

    if (null == context) {
      return null;
    }

    if (context.UsageMode == LicenseUsageMode.Runtime) {
      String key;
      key = context.GetSavedLicenseKey( type, null );
      if( key != null ) {
        // Appends a NUL and encodes with the default code page before building the license;
        // instance must be a Table or the cast below throws.
        lic = new CoreLicense( Encoding.Default.GetBytes( key + "\0" ) );
        Table t = (Table)instance;
        t.RuntimeLicense = key;
      }

      if( lic != null ) {
        return lic;
      }
    }

    if (null == lic) {
      String key = null;
      try {
        key = LicenseKeyLoader.GetKey( 0xd, type, ref ret_code );
      } catch (Exception) {
      }
      if( null != key ) {
        context.SetSavedLicenseKey( type, key );
      }
    }
    return new CoreLicense(null);
  }
}
}
