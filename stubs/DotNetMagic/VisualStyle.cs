// Stand-in for Crownwood DotNetMagic's VisualStyle (outside code that cannot be had): the styles
// the texture-archive editor picks for its tab control.
namespace Crownwood.DotNetMagic.Common
{
    public enum VisualStyle
    {
        Blue,
        Silver,
        Black,
        Office2003,
        IDE2005,
        Plain,
        Office2007Blue,
        Office2007Silver,
        Office2007Black
    }
}
