/*
 * Walks the whole Windows network through the mpr.dll enumeration calls and records every resource
 * in a tree keyed by dotted positions. GetCurrentStat creates an empty NetWorkNodes and hands it
 * to the recursive WNetOE. WNetOE opens an enumeration, reads entries in batches into an unmanaged
 * buffer, copies each one into a NETRESOURCE, adds it to the shared collection and descends into
 * every container. Each recursion level opens and closes its own enumeration handle and buffer
 * around its loop.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace WNet
{
    public class Cmds
    {
        #region Constants ...
        /// <summary>
        /// Prefix for trace messages, so each logged error names the class and method it came from.
        /// </summary>
        private const string cMyClass = "Cmds.";
        #endregion


        #region Enumerations/Structures ...
        private enum NERR
        {
            NERR_Success = 0,
            ERROR_MORE_DATA = 234,
            ERROR_NO_BROWSER_SERVERS_FOUND = 6118,
            ERROR_INVALID_LEVEL = 124,
            ERROR_ACCESS_DENIED = 5,
            ERROR_INVALID_PARAMETER = 87,
            ERROR_NOT_ENOUGH_MEMORY = 8,
            ERROR_NETWORK_BUSY = 54,
            ERROR_BAD_NETPATH = 53,
            ERROR_NO_NETWORK = 1222,
            ERROR_INVALID_HANDLE_STATE = 1609,
            ERROR_EXTENDED_ERROR = 1208
        }
        public enum RESOURCE_SCOPE
        {
            RESOURCE_CONNECTED = 1,
            RESOURCE_GLOBALNET = 2,
            RESOURCE_REMEMBERED = 3,
            RESOURCE_RECENT = 4,
            RESOURCE_CONTEXT = 5,
        }
        public enum RESOURCE_TYPE
        {
            RESOURCETYPE_ANY = 0x00000000,
            RESOURCETYPE_DISK = 0x00000001,
            RESOURCETYPE_PRINT = 0x00000002,
            RESOURCETYPE_RESERVED = 0x00000008,
        }
        public enum RESOURCE_DISPLAYTYPE
        {
            RESOURCE_DISPLAY_TYPE_GENERIC = 0x00000000,
            RESOURCE_DISPLAY_TYPE_DOMAIN = 0x00000001,
            RESOURCE_DISPLAY_TYPE_SERVER = 0x00000002,
            RESOURCE_DISPLAY_TYPE_SHARE = 0x00000003,
            RESOURCE_DISPLAY_TYPE_FILE = 0x00000004,
            RESOURCE_DISPLAY_TYPE_GROUP = 0x00000005,
            RESOURCE_DISPLAY_TYPE_NETWORK = 0x00000006,
            RESOURCE_DISPLAY_TYPE_ROOT = 0x00000007,
            RESOURCE_DISPLAY_TYPE_SHAREADMIN = 0x00000008,
            RESOURCE_DISPLAY_TYPE_DIRECTORY = 0x00000009,
            RESOURCE_DISPLAY_TYPE_TREE = 0x0000000A,
            RESOURCE_DISPLAYTYPE_NDSCONTAINER = 0x0000000B
        }
        public enum RESOURCE_USAGE
        {
            RESOURCEUSAGE_CONNECTABLE = 0x00000001,
            RESOURCEUSAGE_CONTAINER = 0x00000002,
            RESOURCEUSAGE_NOLOCALDEVICE = 0x00000004,
            RESOURCEUSAGE_SIBLING = 0x00000008,
            RESOURCEUSAGE_ATTACHED = 0x00000010,
            /// <summary>
            /// RESOURCEUSAGE_ALL is 0x13: the connectable, container and attached bits, without the
            /// no-local-device and sibling bits.
            /// </summary>
            RESOURCEUSAGE_ALL = (RESOURCEUSAGE_CONNECTABLE | RESOURCEUSAGE_CONTAINER | RESOURCEUSAGE_ATTACHED),
        }

        /// <summary>
        /// Sequential layout must match the native record: four 32-bit values, then four string
        /// pointers. Entries are read straight out of the enumeration buffer and stepped over with
        /// Marshal.SizeOf.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct NETRESOURCE
        {
            public RESOURCE_SCOPE dwScope;
            public RESOURCE_TYPE dwType;
            public RESOURCE_DISPLAYTYPE dwDisplayType;
            public RESOURCE_USAGE dwUsage;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpLocalName;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpRemoteName;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpComment;
            [MarshalAs(UnmanagedType.LPTStr)]
            public string lpProvider;
        }
        #endregion


        #region Externals ...
        /// <returns>
        ///    NO_ERROR (0)	        Success
        ///    ERROR_MORE_DATA (234)	Buffer too small for any one entry
        ///    ERROR_NO_MORE_ITEMS (259)	No more entries
        ///    ERROR_INVALID_HANDLE (6)	Invalid enumeration handle
        /// </returns>
        public static int WNetEnumResource(
            IntPtr hEnum,
            ref Int32 lpcCount,
            IntPtr lpBuffer,
            ref Int32 lpBufferSize) { return global::Win32.Mpr.WNetEnumResource(hEnum, ref lpcCount, lpBuffer, ref lpBufferSize); }



        /// <returns>
        ///    NO_ERROR (0)	    Success
        ///    ERROR_MORE_DATA (234)	    Buffer too small
        ///    ERROR_INVALID_PARAMETER (87)	    Invalid dwUsage or bad network type
        ///    ERROR_NO_MORE_ITEMS (259)	    No (more) resources available
        /// </returns>
        public static int WNetOpenEnum(
            RESOURCE_SCOPE dwScope,
            RESOURCE_TYPE dwType,
            RESOURCE_USAGE dwUsage,
            object lpNetResource,
            out IntPtr lphEnum) { return global::Win32.Mpr.WNetOpenEnum((int)dwScope, (int)dwType, (int)dwUsage, lpNetResource, out lphEnum); }


        public static int WNetCloseEnum(
            IntPtr hEnum) { return global::Win32.Mpr.WNetCloseEnum(hEnum); }
        #endregion


        #region Lib ...
        public Cmds()
        {

        }



        /// <summary>
        /// Enumerates the children of resource o, or of the network root when o is null, and
        /// appends each one to r under a key built from prefix s. The key is s, a dot and the
        /// entry's position n among all the container's entries, counted across batches, so with
        /// s = "0" the third entry becomes "0.2".
        /// A root call with empty s gives bare "0", "1" and so on. A failed open returns without
        /// adding anything, so that branch simply has no children.
        /// </summary>
        private static void WNetOE(object o, string s, NetWorkNodes r)
        {
            Int32 res;
            IntPtr h;
            try
            {
                // Global scope, any type and the ALL usage filter. o is passed as lpNetResource
                // marshalled AsAny, so a NETRESOURCE from the level above names the container to
                // open.
                res = WNetOpenEnum(RESOURCE_SCOPE.RESOURCE_GLOBALNET, RESOURCE_TYPE.RESOURCETYPE_ANY, RESOURCE_USAGE.RESOURCEUSAGE_ALL, o, out h);
                if (res != 0)
                    return;

                int iCount, i, n = 0;
                // Each recursion level allocates its own 16384-byte batch buffer, so a parent's
                // entries stay intact while a child is enumerated.
                int dw = 16384;
                IntPtr ptr = Marshal.AllocHGlobal(dw);
                while (true)
                {
                    // -1 asks for as many entries as fit in the buffer. Both values are reset on
                    // every pass because the call overwrites them with the number returned and, on
                    // ERROR_MORE_DATA, with the size needed.
                    iCount = -1;
                    dw = 16384;
                    res = Cmds.WNetEnumResource(h, ref iCount, ptr, ref dw);

                    // Any nonzero result, including the end-of-list code, or an empty batch ends
                    // the loop.
                    if (res == 0 && iCount > 0)
                    {
                        Cmds.NETRESOURCE nr;
                        // Steps through the array of fixed-size records at the start of the
                        // buffer; the strings they point to also live in the buffer.
                        long ptr2 = ptr.ToInt64();
                        for (i = 0; i < iCount; i++)
                        {
                            string szKey;
                            if (s.Length == 0)
                                szKey = n.ToString();
                            else
                                szKey = s + "." + n.ToString();
                            n++;

                            // PtrToStructure copies the pointed-to text into managed strings, so
                            // nr keeps its values after the buffer is reused.
                            nr = (Cmds.NETRESOURCE)Marshal.PtrToStructure(new IntPtr(ptr2), typeof(Cmds.NETRESOURCE));

                            r.Add(szKey, (int)nr.dwScope, (int)nr.dwType, (int)nr.dwDisplayType, (int)nr.dwUsage, nr.lpLocalName, nr.lpRemoteName, nr.lpComment, nr.lpProvider);
                            // Only entries with the container bit set are descended into. nr
                            // becomes the starting resource and szKey becomes the prefix for its
                            // children.
                            if (RESOURCE_USAGE.RESOURCEUSAGE_CONTAINER == (nr.dwUsage & RESOURCE_USAGE.RESOURCEUSAGE_CONTAINER))
                                WNetOE(nr, szKey, r);

                            ptr2 += Marshal.SizeOf(nr);
                        }
                    }
                    else
                        break;
                }
                // The buffer is freed only after the whole batch is done, because entries are
                // still read from it after each recursive call returns.
                Marshal.FreeHGlobal(ptr);

                // Releases this level's enumeration handle; the result is not checked.
                Cmds.WNetCloseEnum(h);
            }
            catch (System.Exception e)
            {
                // Every recursion level traces and rethrows, so an error deep in the tree is
                // logged once per level on its way out.
                Trace.WriteLine(cMyClass + "WNetOE Err " + e.Message);
                throw;
            }
        }



        /// <summary>
        /// Builds a fresh tree of all network resources on each call, starting at the root with an
        /// empty key prefix, and returns it typed as object. Enumeration errors are traced and
        /// rethrown.
        /// </summary>
        public object GetCurrentStat()
        {
            NetWorkNodes r;
            try
            {
                r = new NetWorkNodes();
                WNetOE(null, "", r);
                return r;
            }
            catch (System.Exception e)
            {
                Trace.WriteLine(cMyClass + "GetCurrentStat Err " + e.Message);
                throw;
            }
        }
        #endregion
    }
}
