using System.Drawing;
using System.IO;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// An icon in a data contract: <see cref="Icon"/> is not serializable by the data contract serializer, so the icon
    /// is kept as the bytes of its .ico form.
    /// </summary>
    [DataContract]
    internal sealed class IconData
    {
        [DataMember(Name = "b")]
        private byte[] _bytes;

        private Icon _icon;

        public IconData(Icon icon)
        {
            _icon = icon;
            if (icon != null)
            {
                using (var stream = new MemoryStream())
                {
                    icon.Save(stream);
                    _bytes = stream.ToArray();
                }
            }
        }

        public Icon Icon
        {
            get
            {
                if (_icon == null && _bytes != null && _bytes.Length > 0)
                {
                    using (var stream = new MemoryStream(_bytes))
                    {
                        _icon = new Icon(stream);
                    }
                }

                return _icon;
            }
        }
    }
}
