/*
 * Declares the option sets the InAzure components work with: redirect handling, store kinds, blob
 * access, certificate stores, firewalls, proxy authentication and SSL, block lists and table
 * entity property types.
 */
namespace nsoftware.InAzure
{
    /// <summary>
    /// These numeric values are exchanged as ints with the core layer, so renumbering them changes
    /// behavior. The same holds for every enum below.
    /// </summary>
    public enum AzurerequestFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
    public enum AzurerequestStoreTypes
    {
        stBlobQueue = 0,
        stTable = 1
    }
    public enum BlobAccessPolicies
    {
        apFullPublic = 0,
        apBlobsOnly = 1,
        apPrivate = 2
    }
    /// <summary>
    /// This enum has the same three values as AzurerequestFollowRedirects, and so do
    /// QueueFollowRedirects and TableFollowRedirects, so a number means the same redirect rule in
    /// each component.
    /// </summary>
    public enum BlobFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
    /// <summary>
    /// There are thirteen members, 0 to 12. After cstMachine they mostly come in File and Blob
    /// pairs, and cstSSHPublicKey is the only unpaired one.
    /// </summary>
    public enum CertStoreTypes
    {
        cstUser = 0,
        cstMachine = 1,
        cstPFXFile = 2,
        cstPFXBlob = 3,
        cstJKSFile = 4,
        cstJKSBlob = 5,
        cstPEMKeyFile = 6,
        cstPEMKeyBlob = 7,
        cstPublicKeyFile = 8,
        cstPublicKeyBlob = 9,
        cstSSHPublicKey = 10,
        cstP7BFile = 11,
        cstP7BBlob = 12
    }
    /// <summary>
    /// fwNone is 0, which is also the default value of any unset field of this type.
    /// </summary>
    public enum FirewallTypes
    {
        fwNone = 0,
        fwTunnel = 1,
        fwSOCKS4 = 2,
        fwSOCKS5 = 3
    }
    /// <summary>
    /// authNone is 3, not 0, so a field of this type left at its default means authBasic.
    /// </summary>
    public enum ProxyAuthSchemes
    {
        authBasic = 0,
        authDigest = 1,
        authProprietary = 2,
        authNone = 3,
        authNtlm = 4,
        authNegotiate = 5
    }
    public enum ProxySSLTypes
    {
        psAutomatic = 0,
        psAlways = 1,
        psNever = 2,
        psTunnel = 3
    }
    public enum QueueFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
    public enum TBlockTypes
    {
        btCommitted = 0,
        btUncommitted = 1,
        btLatest = 2
    }
    public enum TEntityTypes
    {
        etBinary = 0,
        etBoolean = 1,
        etDateTime = 2,
        etDouble = 3,
        etGuid = 4,
        etInt32 = 5,
        etInt64 = 6,
        etString = 7
    }
    public enum TableFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
}
