/*
 * Pairs a Windows CryptoAPI provider handle with an imported key handle so both can be acquired
 * and released together. Initialize releases any handles already held, works out the provider type
 * from the provider string, and acquires the context, creating the key container if it is missing.
 * ImportKey needs that provider handle and stores the key handle it returns. Dispose, also run by
 * the finalizer, destroys the key before releasing the provider.
 */
using nsoftware.Sys.Internal.Public.WinSSL;
using nsoftware.Sys.Internal.Public;
using System;

namespace nsoftware.core {
	internal class CryptoProviderContext {
		private const uint CRYPT_DELETEKEYSET = 0x10;

	    private IntPtr hProvider;
		private IntPtr hKey;

		internal CryptoProviderContext() {
			hProvider = IntPtr.Zero;
			hKey = IntPtr.Zero;
		}

		~CryptoProviderContext() {
			Dispose();
		}

		/// <summary>
		/// The key is released before the provider it was imported into, and zeroed handles make
		/// repeated calls do nothing.
		/// </summary>
		internal void Dispose() {
			ReleaseKey();
			ReleaseProvider();
		}

		private void ReleaseProvider() {
			if (hProvider != IntPtr.Zero) {
				WinSSL.CryptReleaseContext.Invoke(hProvider,0);
				hProvider = IntPtr.Zero;
			}
		}

		private void ReleaseKey() {
		    if (hKey != IntPtr.Zero) {
				WinSSL.CryptDestroyKey.Invoke(hKey);
				hKey = IntPtr.Zero;
			}
		}

		/// <summary>
		/// For "Name:24" this returns 24 and trims provider to "Name"; if the text after the colon
		/// is not a uint, the whole string goes to name matching. A leading colon is not a
		/// separator. Null, empty and unknown names give PROV_RSA_FULL.
		/// </summary>
		public static uint validateProvType(ref string provider) {
	        int pos;
			uint res;

			if (string.IsNullOrEmpty(provider)) return WinSSL.PROV_RSA_FULL;

			// check to see if the format is 'name:type' 
			pos = provider.IndexOf(':');
			if (pos > 0) {
				try {
					res = uint.Parse(provider.Substring(pos+1));
					provider = provider.Substring(0,pos);
					return res;
				} catch (Exception) {}
			}

			if (provider.Equals("Microsoft Base DSS and Diffie-Hellman Cryptographic Provider",StringComparison.InvariantCultureIgnoreCase)) {
				res = WinSSL.PROV_DSS_DH;
			} else if (provider.Equals("Microsoft Base DSS Cryptographic Provider",StringComparison.InvariantCultureIgnoreCase)) {
				res = WinSSL.PROV_DSS;
			} else if (provider.Equals("Microsoft DH SChannel Cryptographic Provider",StringComparison.InvariantCultureIgnoreCase)) {
				res = WinSSL.PROV_DH_SCHANNEL;
			} else if (provider.Equals("Microsoft Enhanced DSS and Diffie-Hellman Cryptographic Provider",StringComparison.InvariantCultureIgnoreCase)) {
				res = WinSSL.PROV_DSS_DH;
			} else if (provider.Equals("Microsoft Enhanced RSA and AES Cryptographic Provider",StringComparison.InvariantCultureIgnoreCase)) {
				res = WinSSL.PROV_RSA_AES;
			} else if (provider.Equals("Microsoft RSA SChannel Cryptographic Provider",StringComparison.InvariantCultureIgnoreCase)) {
				res = WinSSL.PROV_RSA_SCHANNEL;
			} else res = WinSSL.PROV_RSA_FULL;

			return res;
		}

		internal void Initialize(string provider, string container, uint createFlags) {
			uint provType;
			bool success;
			string msg;

			Dispose();
			// An empty name becomes null so the acquire call uses the default provider.
			if (provider != null && provider.Length <= 0) provider = null;

			provType = validateProvType(ref provider);
			success = WinSSL.CryptAcquireContext.Invoke(ref hProvider, container, provider, provType, createFlags);
			if (!success) {
				// Failures while deleting a keyset are ignored rather than thrown.
				if ((createFlags & CRYPT_DELETEKEYSET) != CRYPT_DELETEKEYSET) {
					// Only a missing key container causes a retry with CRYPT_NEWKEYSET added; any
					// other error throws.
					if (NSSystem.GetLastError() == WinSSL.NTE_BAD_KEYSET) {
						success = WinSSL.CryptAcquireContext.Invoke(ref hProvider, container, provider, provType, WinSSL.CRYPT_NEWKEYSET|createFlags);
						if (!success) {
							msg = String.Format("Could not create new keyset: {0}",NSSystem.FormatLastError());
							throw new ibz10eg(221, msg);
						}
					} else {
						msg = String.Format("Could not acquire CSP: {0}", NSSystem.FormatLastError());
						throw new ibz10eg(221, msg);
					}
				}
			}
		}

		/// <summary>
		/// Needs a provider from a successful Initialize; a null keydata fails at keydata.Length.
		/// </summary>
		internal void ImportKey(byte[] keydata, uint flags) {
			bool success;

			success = WinSSL.CryptImportKey.Invoke(hProvider, keydata,keydata.Length,IntPtr.Zero,flags,ref hKey);
			if (!success) {
				throw new ibz10e(NSSystem.GetLastError(),"Could not import key.");
			}
		}
    }
}
