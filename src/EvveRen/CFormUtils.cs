using System;
using System.Drawing;
using System.Windows.Forms;

namespace EvveRen
{
    /// <summary>Window helpers of the brokerage forms.</summary>
    public static class CFormUtils
    {
        /// <summary>
        /// Keeps the form hChild above the window hParent (its owner) and in front of it: the
        /// managed way of parenting a form to another program window by handle. Either handle
        /// that is not a window of this program leaves the form as it is.
        /// </summary>
        public static void SetParentWindow(int hParent, int hChild)
        {
            Form oChild = Control.FromHandle(new IntPtr(hChild)) as Form;
            Control oParent = Control.FromHandle(new IntPtr(hParent));
            if (oChild == null || oParent == null)
                return;
            Form oOwner = oParent as Form ?? oParent.FindForm();
            if (oOwner != null && oOwner != oChild)
                oChild.Owner = oOwner;
        }

        /// <summary>Brings the window with this handle, or the form that holds it, to the front.</summary>
        public static void BringToFront(IntPtr hWnd)
        {
            Control oControl = Control.FromHandle(hWnd);
            if (oControl == null)
                return;
            Form oForm = oControl as Form ?? oControl.FindForm();
            if (oForm != null)
                oForm.Activate();
            oControl.BringToFront();
        }

        /// <summary>Makes the button's image background (the given colour) transparent.</summary>
        public static void MakeTransparent(ButtonBase oButton, Color oTransparentColor)
        {
            Bitmap oImage = oButton.Image as Bitmap;
            if (oImage != null)
                oImage.MakeTransparent(oTransparentColor);
            oButton.FlatStyle = FlatStyle.Flat;
            oButton.FlatAppearance.BorderSize = 0;
            oButton.BackColor = Color.Transparent;
        }

        /// <summary>The width in pixels of the text drawn in the font.</summary>
        public static int StringWidth(Graphics oGraphics, Font oFont, string sText)
        {
            return (int)Math.Ceiling(oGraphics.MeasureString(sText ?? string.Empty, oFont).Width);
        }
    }
}
