using System.Windows.Forms;

namespace BraraVo.Forms.Design { internal interface IImageListAccessor { ImageList GetImageList(); } }
