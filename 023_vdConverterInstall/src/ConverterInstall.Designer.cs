namespace vdConverterInstall
{
	partial class ConverterInstall
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
	}
}
