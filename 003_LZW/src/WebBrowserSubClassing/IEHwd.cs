/*****************************************************
	Description:    Die Bibliothek hilft beim
                    unterklassifizieren des 
                    IE-Windows um eigene Menüs
                    aufrufen zu können.

 *****************************************************/

using System;
using System.Text;


namespace WebBrowserSubClassing
{
    public class IEHwd
    {

        #region Constants ...
        /// <summary>
        /// Index passed to SetWindowLong to replace a window's message procedure.
        /// </summary>
        const int GWL_WNDPROC = -4;
        const int WM_LBUTTONDOWN = 0x0201;
        const int WM_RBUTTONDOWN = 0x0204;
        const int WM_RBUTTONDBLCLK = 0x0206;

        // . Declarations -----------------------------------------------

        private delegate int EnumChildProc(IntPtr hWnd, IntPtr lParam);


        /// <summary>
        /// delegate method to handle all windows message
        /// </summary>
        private delegate int Win32WndProc(IntPtr hWnd, int Msg, int wParam, int lParam);
        /// <summary>
        /// Held in a field so the delegate given to Windows as the window procedure stays
        /// referenced and is not garbage-collected while the window can still call it.
        /// </summary>
        private Win32WndProc newWndProc = null;

        /// <summary>
        /// Browser server window found by the last call to IEFromhWnd, or zero if none was found.
        /// </summary>
        private IntPtr GhWnd;
        private System.Windows.Forms.ContextMenu ieContextMenu;
        private System.Windows.Forms.Form currForm;

        #endregion



        // . External functions -----------------------------------------

        [System.Runtime.InteropServices.DllImport("user32")]
        public static extern int GetClassName(int hwnd, StringBuilder lpClassName, int nMaxCount);


        /// <summary>
        /// Description:
        /// The EnumChildWindows function enumerates the child windows that belong to the 
        /// specified parent window by passing the handle to each child window, in turn, 
        /// to an application-defined callback function. EnumChildWindows continues until 
        /// the last child window is enumerated or the callback function returns FALSE. 
        /// </summary>
        [System.Runtime.InteropServices.DllImport("user32")]
        public static extern int EnumChildWindows(int hwndParent, Delegate lpEnumFunc, int lParam);       



        /// <summary>
        /// This function changes an attribute of the specified window; 
        /// it also sets a 32-bit (long) value at the specified offset into the extra window memory.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("user32")]
        private static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, Win32WndProc newProc);


        [System.Runtime.InteropServices.DllImport("user32")]
        private static extern int CallWindowProc(IntPtr lpPrevWndFunc, IntPtr hWnd, int Msg, int wParam, int lParam);


        [System.Runtime.InteropServices.DllImport("user32")]
        private static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, IntPtr newProc);


        [System.Runtime.InteropServices.DllImport("user32")]
        public static extern int GetCursorPos(ref System.Drawing.Point lpPoint);


        [System.Runtime.InteropServices.DllImport("user32")]
        public static extern int ScreenToClient(int hwnd, ref System.Drawing.Point lpPoint);

        // . Properties -------------------------------------------------
        public System.Windows.Forms.ContextMenu IEContextMenu
        {
            set { ieContextMenu = value; }
        }

        public System.Windows.Forms.Form CurrForm
        {
            set { currForm = value; }
        }


        // . External methods -------------------------------------------

        public IntPtr IEFromhWnd(IntPtr hWnd)
        {
            // Searches the descendants of hWnd for the first window of class "Internet
            // Explorer_Server" and returns what EnumChild stored, or zero if none is found. A hWnd
            // that is itself such a window is returned without a search, and zero gives zero.
            GhWnd = (hWnd != IntPtr.Zero && IsIEServerWindow(hWnd)) ? hWnd : IntPtr.Zero;
            if (hWnd != IntPtr.Zero && !IsIEServerWindow(hWnd))
            {
                // A local delegate is enough here, because EnumChildWindows calls it only before
                // returning.
                EnumChildProc lpEnumFunc = new EnumChildProc(EnumChild);
                EnumChildWindows(hWnd.ToInt32(), lpEnumFunc, hWnd.ToInt32());
            }

            return GhWnd;
        }




        /// <summary>
        /// Enumeration callback: returning zero stops EnumChildWindows at the first browser server
        /// window, and returning one lets it continue.
        /// </summary>
        private int EnumChild(IntPtr hWnd, IntPtr lParam)
        {
            if (IsIEServerWindow(hWnd))
                {
                    GhWnd = hWnd;
                    return 0;
                }
                return 1;
       }


        /// <summary>
        /// Checks if window is used for WebBrowser
        /// </summary>
        private bool IsIEServerWindow(IntPtr hWnd)
        {
            //create some space for the function
            StringBuilder buf = new StringBuilder(512);


            // try to get the classname of the window
            GetClassName(hWnd.ToInt32(), buf, buf.Capacity);


            // check if it is a internet explorer server window
            if (buf.ToString() == "Internet Explorer_Server")
            {
                return true;
            }
            return false;

        }


        /// <summary>
        /// perform subclassing process with given hWnd
        /// </summary>
        public void StartSubclass(IntPtr hWnd)
        {
                // A new delegate is created on every call and replaces the previous one in
                // newWndProc.
                newWndProc = new Win32WndProc(MyWndProc);

                // Only the procedure returned by the first SetWindowLong is kept; later calls
                // leave it alone. That way StopSubclass restores the window's original handler,
                // not a delegate installed here.
                if (oldWndProc.ToInt32() != 0)
                    // subclassing allready done
                    SetWindowLong(hWnd, GWL_WNDPROC, newWndProc);
                else
                    // set the message handler and save the address of old handler
                    oldWndProc = SetWindowLong(hWnd, GWL_WNDPROC, newWndProc);
        }


        /// <summary>
        /// Puts back the procedure saved by the first StartSubclass; oldWndProc keeps its value
        /// afterwards.
        /// </summary>
        public void StopSubclass(IntPtr hWnd)
        {
            // set default message handler
            SetWindowLong(hWnd, GWL_WNDPROC, oldWndProc);
        }



        /// <summary>
        /// Replacement window procedure. CurrForm and IEContextMenu must be set before subclassing
        /// starts, because a right click uses both.
        /// </summary>
        private int MyWndProc(IntPtr hWnd, int Msg, int wParam, int lParam)
        {
            switch (Msg)
            {
                case WM_RBUTTONDOWN:
                    System.Drawing.Point p = new System.Drawing.Point();
                    // GetCursorPos gives screen coordinates. They are converted to the form's
                    // client area because ContextMenu.Show positions the menu relative to the
                    // control passed in.
                    GetCursorPos(ref p);
                    ScreenToClient(currForm.Handle.ToInt32(), ref p);
                    ieContextMenu.Show(currForm, p);

                    // Returning 0 without calling the old procedure keeps the browser from seeing
                    // the click, so only this menu appears.
                    return 0;
                case WM_RBUTTONDBLCLK:
                    // Right double-clicks are swallowed as well, so the browser never receives
                    // them.
                    return 0;
				case WM_LBUTTONDOWN:
				default:
					// All other messages, left clicks included, go to the saved original
					// procedure, so the browser behaves normally for them.
					return CallWindowProc(oldWndProc, hWnd, Msg, wParam, lParam);
			}
        }

        /// <summary>
        /// Zero until the first StartSubclass; StartSubclass tests it to decide whether to save the
        /// previous procedure.
        /// </summary>
        public IntPtr oldWndProc = IntPtr.Zero;
    }
}
