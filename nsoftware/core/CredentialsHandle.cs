/*
 * Wraps an SSPI credentials handle so that it is released once, either by Dispose or by the
 * finalizer, and compares two wrappers by the lower and upper values of their handles.
 */
using System;
using nsoftware.Sys.Internal.Public;

namespace nsoftware.core
{
    internal class CredentialsHandle : IDisposable
    {
        SecHandle lpCredential = null;
        bool disposed = false;

        public CredentialsHandle(SecHandle lpCredential)
        {
            this.lpCredential = lpCredential;
        }
        /// <summary>
        /// The finalizer path passes false, but the release code does not depend on that flag, so
        /// the handle is freed either way.
        /// </summary>
        ~CredentialsHandle()
        {
            Dispose(false);
        }

        public SecHandle getHandle()
        {
            return lpCredential;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (lpCredential != null)
                {
                    // Any failure to free the handle is swallowed, and the field is cleared in
                    // finally so no later call tries to release it again.
                    try
                    {
                        // Release the AcquireCredentialsHandle handle.
                        SecurityBase.FreeCredentialsHandle(lpCredential);
                    }
                    catch { }
                    finally
                    {
                        lpCredential = null;
                    }
                }
                disposed = true;
            }
        }

        public override bool Equals(object obj)
        {
            if (obj == null || !(obj is CredentialsHandle))
                return false;

            CredentialsHandle o = obj as CredentialsHandle;
            // Once disposed, or if it was built with null, a wrapper is never equal to anything,
            // not even itself.
            if (lpCredential == null || o.getHandle() == null)
                return false;

            return (
                lpCredential.dwLower == o.getHandle().dwLower &&
                lpCredential.dwUpper == o.getHandle().dwUpper);
        }
    }
}
