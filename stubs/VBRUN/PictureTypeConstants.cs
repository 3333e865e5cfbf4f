// Stand-in for VBRUN.PictureTypeConstants of the Visual Basic 6 runtime type library (msvbvm60),
// which cannot be had here; mce names the type only (IMCEResource.ImageToPicture), no member.
namespace VBRUN
{
    public enum PictureTypeConstants
    {
    }
}
