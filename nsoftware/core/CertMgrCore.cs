/*
 * Gives certificate management on top of CertComponentBase: it holds settings such as key type,
 * validity days, store type, root store name and the selected certificate, and turns store,
 * store-list and chain lookups into tab- and newline-separated text. Each listing method first
 * replaces sbStoreList, then runs a Windows API call or a registry, file or smart-card store;
 * every result goes through getCertificateStoreName or getCertificateFieldValues. Those methods
 * raise the matching event on the owning CertMgr, if there is one, and append a line to
 * sbStoreList. reset runs in the constructor and in processProperties, and restores only part of
 * the settings.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.Win32;
using nsoftware.Sys.Internal.Public;

namespace nsoftware.core
{
  internal class CertMgrCore : CertComponentBase
  {
    /// <summary>
    /// Kept in a field so the delegate passed to native CertEnumSystemStore stays reachable for the
    /// whole enumeration; the constructor sets it to certStoreCallback.
    /// </summary>
    WinSSL.StoreEnumCallbackDelegate _storeEnumCallback;

    /// <summary>
    /// Add and remove are synchronized and combine handlers into the same delegate that both
    /// store-list methods pass to the native enumeration.
    /// </summary>
    event WinSSL.StoreEnumCallbackDelegate onStoreEnum
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add { _storeEnumCallback += value; }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove { _storeEnumCallback -= value; }
    }

    private Certificate cert = new Certificate();
    private nsoftware.core.j2cs.ByteBuffer certVBuf = new nsoftware.core.j2cs.ByteBuffer();
    private int keyBits = 1024;
    private int importCertAction = 3;
    /// <summary>
    /// Starts at 0, but the constructor's reset call sets it to 1, and setCertKeyType accepts only
    /// 1 or 2.
    /// </summary>
    private int keyType = 0;
    private int publicExponent = 0;
    private int storeType = 0;
    private int validDaysAfter = 365;
    private string certComment = "";
    private string certName = "";
    private string certPassword = "";
    private string certEncodedPassword = "";
    private string certEncoded = CertComponentBase.Empty;
    private string certSubject = "";
    private string certStoreName = "";
    private byte[] rootStore = Util.getBytes("MY");
    private string csp = "Microsoft Base Cryptographic Provider v1.0";
    private String[] certOutputFormat = { "" };
    /// <summary>
    /// Shared output buffer. Each listing method creates a new writer before any callback writes to
    /// it, so the callbacks must only run inside one of those methods.
    /// </summary>
    private System.IO.StringWriter sbStoreList = null;
    private CertMgr owner = null;

    internal CertMgrCore(object owner, object m) : base(m)
    {
      // Any other owner type leaves owner null, so events are skipped but output is still
      // collected.
      if (owner is CertMgr)
        this.owner = (CertMgr)owner;
      _storeEnumCallback = new WinSSL.StoreEnumCallbackDelegate(this.certStoreCallback);
      reset();
    }

    internal void assignCert(Certificate cert)
    {
      this.cert = cert;
      // A null certificate leaves certVBuf at its previous buffer.
      if (cert != null)
        certVBuf = cert.getBuffer();
    }

    internal void setStoreType(int storeType)
    {
      this.storeType = storeType;
    }

    internal int getStoreType()
    {
      return storeType;
    }

    internal void setRootStore(byte[] rootStore)
    {
      // Passes the whole array, so a null argument throws here at rootStore.Length.
      setRootStore(rootStore, 0, rootStore.Length);
    }

    internal void setRootStore(byte[] rootStore, int offset, int count)
    {
      this.rootStore = Util.copyOf(rootStore, offset, count);
    }

    internal byte[] getRootStore()
    {
      return rootStore;
    }

    internal void setCertEncoded(string certEncoded)
    {
      this.certEncoded = certEncoded;
    }

    internal string getCertEncoded()
    {
      return this.certEncoded;
    }

    internal int getCertValidityTime()
    {
      return this.validDaysAfter;
    }

    internal void setCertValidityTime(int validityTime)
    {
      this.validDaysAfter = validityTime;
    }

    internal int getCertKeyLength()
    {
      return this.keyBits;
    }

    internal void setCertKeyLength(int keyLength)
    {
      this.keyBits = keyLength;
    }

    internal int getCertKeyType()
    {
      return this.keyType;
    }

    internal void setCertKeyType(int keyType)
    {
      if (keyType != 2 && keyType != 1)
        throw new ComponentException(202, "KeyType must be either 1 or 2.");
      this.keyType = keyType;
    }

    internal String getCSP()
    {
      return this.csp;
    }

    internal void setCSP(String csp)
    {
      this.csp = csp;
    }

    internal void setCertPassword(String certPassword)
    {
      // Null is treated as an empty password before it is encoded and stored in
      // certEncodedPassword.
      if (certPassword == null)
        certPassword = "";
      this.certEncodedPassword = Util.encode(8, certPassword);
    }

    protected internal override string getParamValue(ConfigParam paramName)
    {
      // Each set branch falls through to return Empty. Unknown names go to the base class.
      if (paramName.equalsIgnoreCase("CertValidityTime"))
      {
        if (paramName.isGet())
          return CertComponentBase.Empty + getCertValidityTime();
        else
          setCertValidityTime(paramName.getValueInt());
      }
      else if (paramName.equalsIgnoreCase("CertKeyLength"))
      {
        if (paramName.isGet())
          return CertComponentBase.Empty + getCertKeyLength();
        else
          setCertKeyLength(paramName.getValueInt());
      }
      else if (paramName.equalsIgnoreCase("CSP"))
      {
        if (paramName.isGet())
          return getCSP();
        else
          setCSP(paramName.getValue());
      }
      else if (paramName.equalsIgnoreCase("CertKeyType"))
      {
        if (paramName.isGet())
          return "" + getCertKeyType();
        else
          setCertKeyType(paramName.getValueInt());
      }
      else if (paramName.equalsIgnoreCase("CertFriendlyName"))
      {
        // Read-only: a set is ignored, and a get with no certificate returns Empty.
        if (paramName.isGet() && cert != null)
          return cert.getFriendlyName();
      }
      else if (paramName.equalsIgnoreCase("CertificateOutputFormat"))
      {
        // The list is kept split on "|", so "PEM|DER" is stored as two entries and joined back
        // with "|" on get.
        if (paramName.isGet())
          return Util.join(certOutputFormat, "|");
        else
          certOutputFormat = Util.split(paramName.getValue(), "|", true);
      }
      else if (paramName.equalsIgnoreCase("CertComment"))
      {
        if (paramName.isGet())
          return certComment;
        else
          certComment = paramName.getValue();
      }
      else if (paramName.equalsIgnoreCase("ImportCertAction"))
      {
        if (paramName.isGet())
          return "" + importCertAction;
        else
          importCertAction = paramName.getValueInt();
      }
      else
        return base.getParamValue(paramName);
      return CertComponentBase.Empty;
    }

    internal void processProperties()
    {
      reset();
    }

    /// <summary>
    /// Does not touch keyBits, validDaysAfter, csp, importCertAction, certComment or
    /// certOutputFormat, so those survive processProperties.
    /// </summary>
    private void reset()
    {
      certStoreName = CertComponentBase.Empty;
      publicExponent = 65537;
      keyType = 1;
      cert = null;
      storeType = 0;
      rootStore = Util.getBytes("MY");
      certEncoded = CertComponentBase.Empty;
      certSubject = CertComponentBase.Empty;
      certName = CertComponentBase.Empty;
      // The password is set from the current tick count, so it differs from one reset to the next.
      setCertPassword("" + DateTime.Now.Ticks);
    }

    internal String getStoreList()
    {
      sbStoreList = new System.IO.StringWriter();
      if (CertComponentBase.isWindows)
      {
        // Enumeration stops early when certStoreCallback returns false. A failed call raises the
        // base status-message exception before the generic code 279 is thrown.
        if (!WinSSL.CertEnumSystemStore(0x10000, IntPtr.Zero, IntPtr.Zero, _storeEnumCallback))
        {
          raiseStoreEnumErrorExceptionFromStatusMessage();
          string message = "Error enumerating certificate stores: " + NSSystem.FormatLastError();
          throw new ComponentException(279, message);
        }
      }
      else
        getStoreListMono(Registry.CurrentUser);
      return sbStoreList.ToString();
    }

    internal String getLocalStoreList()
    {
      sbStoreList = new System.IO.StringWriter();
      if (CertComponentBase.isWindows)
      {
        // Same flow as getStoreList, but with a different location flag; the non-Windows branch
        // reads Registry.LocalMachine instead.
        if (!WinSSL.CertEnumSystemStore(0x20000, IntPtr.Zero, IntPtr.Zero, _storeEnumCallback))
        {
          raiseStoreEnumErrorExceptionFromStatusMessage();
          string message = "Error enumerating certificate stores: " + NSSystem.FormatLastError();
          throw new ComponentException(279, message);
        }
      }
      else
        getStoreListMono(Registry.LocalMachine);
      return sbStoreList.ToString();
    }

    private void getStoreListMono(RegistryKey key)
    {
      // A missing SystemCertificates key returns with nothing added. Each subkey name is decoded
      // and then reported as one store name.
      RegistryKey k = key.OpenSubKey("Software\\Microsoft\\SystemCertificates");
      if (k == null)
        return;

      String[] subKeyValues = k.GetSubKeyNames();

      for (int i = 0; i < subKeyValues.Length; ++i)
      {
        String value = Util.decodeRegistryName(subKeyValues[i]);
        getCertificateStoreName(value);
      }
      k.Close();
    }

    internal String getStore()
    {
      sbStoreList = new System.IO.StringWriter();
      // The store gets this component in openStore, and whatever has reached sbStoreList by then
      // is returned; closeStore runs even when opening throws.
      CertStore cs = getCertStore();
      try
      {
        cs.openStore(this);
      }
      finally
      {
        cs.closeStore();
      }
      return sbStoreList.ToString();
    }

    private CertStore getCertStore()
    {
      CertStore cs = null;

      // On Windows the store type is ignored. Elsewhere, 0 or 1 gives the registry store, 2 or 3
      // the smart-card store, and 6 and above the file store; 4, 5 or a negative value throws 271.
      if (CertComponentBase.isWindows)
        cs = new WinCertStore();
      else if ((storeType == 0) || (storeType == 1))
        cs = new RegistryCertStore();
      else if (storeType >= 6)
        cs = new FileCertStore();
      else if (storeType == 3 ||
              storeType == 2)
        cs = new SmartCardCertStore();
      else
        throw new ComponentException(271, "Store type not supported.");

      cs.assignCertStore(storeType, rootStore, certEncoded);

      return cs;
    }

    internal String verifyCert()
    {
      String errMsg;
      if (cert == null)
      {
        errMsg = "A certificate must be specified prior to this operation.";
        throw new ComponentException(272, errMsg);
      }
      sbStoreList = new System.IO.StringWriter();
      int errorStatus = 0;
      int infoStatus = 0;
      if (CertComponentBase.isWindows)
      {
        // The chain context is freed in finally even when reading the trust status fails; an
        // NSSystemException is rethrown as code 274.
        IntPtr pChainCtx = IntPtr.Zero;
        IntPtr pCertCtx = cert.getCertCtx();
        if (pCertCtx != IntPtr.Zero)
        {
          try
          {
            pChainCtx = CertMgrLib.GetChainContext(pCertCtx);
            CERT_TRUST_STATUS trustStatus = CertMgrLib.GetTrustStatus(pChainCtx);
            errorStatus = trustStatus.dwErrorStatus;
            infoStatus = trustStatus.dwInfoStatus;
          }
          catch (NSSystemException ex)
          {
            throw new ComponentException(ex, 274, ex.Message);
          }
          finally
          {
            if (pChainCtx != IntPtr.Zero)
              WinSSL.CertFreeCertificateChain(pChainCtx);
          }
        }
      }
      // Every issuer is written with the same status pair. Off Windows, or with a zero certificate
      // context, both values stay 0.
      foreach (Certificate c in cert.getIssuers())
        getCertificateFieldValues(c.getHash(), c.getIssuer(), c.getSubject(), c.getSerialNumber(), errorStatus, infoStatus);
      return sbStoreList.ToString();
    }

    private bool certStoreCallback(IntPtr pvStoreLocationPara, uint dwFlags, IntPtr pvSystemStore, IntPtr pStoreInfo, IntPtr pvReserved)
    {
      getCertificateStoreName(System.Runtime.InteropServices.Marshal.PtrToStringUni(pvStoreLocationPara));
      // Returning false stops the native enumeration once the base class holds a status message.
      return certStatusMessage == null;
    }

    virtual internal void getCertificateFieldValues(
        byte[] certHash,
        String issuer,
        String subject,
        String serialNumber,
        int errorStatus,
        int infoStatus)
    {
      if (owner != null)
        owner.certChainEvent(certHash, issuer, subject, serialNumber, errorStatus, infoStatus);
      // The status values are written in hex, so an errorStatus of 32 appears as "20".
      sbStoreList.WriteLine("{0}\t{1}\t{2}\t{3:x}\t{4:x}", issuer, subject, serialNumber, errorStatus, infoStatus);
    }

    virtual internal void getCertificateFieldValues(
        byte[] certHash,
        String issuer,
        String subject,
        String serialNumber,
        Boolean archived)
    {
      if (owner != null)
        owner.certInfoFoundEvent(certHash, issuer, subject, serialNumber, archived);
      sbStoreList.WriteLine("{0}\t{1}\t{2}\t{3}", issuer, subject, serialNumber, archived);
    }

    public override void onCertStatus(int statusCode, String statusMessage)
    {
      if (owner != null)
        owner.certStatusEvent(statusCode, statusMessage);
    }

    virtual internal void getCertificateStoreName(String storeLocation)
    {
      if (owner != null)
        owner.certStoreListEvent(storeLocation);
      sbStoreList.WriteLine(storeLocation);
    }

  }
}
