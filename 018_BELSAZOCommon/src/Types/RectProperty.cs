/*
 * Holds a rectangle's height and width as public fields mirrored by properties. IsPositiveArea
 * tests height × width > 0, so (-2, -3) also counts. ToString prints "height/width".
 */
namespace BELSAZO.Common.Types
{
	public struct RectProperty
	{
		public double height;
		public double width;
		public double Height { get { return height; } set { height = value; } }
		public double Width { get { return width; } set { width = value; } }
		public RectProperty(double height, double width)
		{

			this.height = height;
			this.width = width;
		}
		public RectProperty(RectProperty rectangle):this(rectangle.height, rectangle.width)
		{}

		/// <summary>
		/// ¸éÀû°ª >0 ÀÌ¸é TRUE¸¦ ¸®ÅÏ
		/// </summary>
		public bool IsPositiveArea {get{if(height * width > 0)return true;else return false;}}

		public override string ToString()
		{
		  return string.Format("{0}/{1}", height, width);
		}
	}
}
