/*
 * Moves the text editor's font and colour settings between the running IDE and an XML file.
 * SaveSettings reads the current settings into a StyleSchema with DeSerializeFromApplication and
 * writes it with SaveToFile. LoadSettings reads a file with DeSerializeFromFile and pushes it into
 * the IDE with ApplyToApplication. A StyleSchema holds one font and a StyleItemCollection of
 * StyleItem entries, each a named display item with foreground, background and bold. Both entry
 * points need _ApplicationObjects.DTE set by _Startup.Startup, and they show any failure in a
 * message box instead of letting it propagate.
 */
using System;
using System.Collections;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Text;
using System.Globalization;
using System.IO;
using System.Xml;
using System.Drawing;
using System.Windows.Forms;
using EnvDTE;

namespace StyleMacros
{
	[StandardModule()]
	public sealed class StyleManager
	{
		static void InitFileDialog(FileDialog fileDialog)
		{
			// Both dialogs share this filter, so the *.vss7 pattern is the default and any file
			// can still be picked through the second entry.
			fileDialog.Filter = "Visual Studio 2003 style(*.vss7)|*.vss7|All files (*.*)|*.*";
		}
		public static void SaveSettings()
		{
			try {
				// Passing this wrapper to ShowDialog makes the IDE main window the owner of the
				// dialog.
				WinWrapper parentWnd = new WinWrapper();
				
				SaveFileDialog saveFileDialog = new SaveFileDialog();
				InitFileDialog(saveFileDialog);
				
				saveFileDialog.Title = "Save Style Settings";
				if (saveFileDialog.ShowDialog(parentWnd) == DialogResult.OK) {
					var currentStyle = StyleManager.StyleSchema.DeSerializeFromApplication();
					string fileName = saveFileDialog.FileName;
					currentStyle.SaveToFile(fileName);
					Interaction.MsgBox("Save Finish");
				}
			} catch (Exception ex) {
				Interaction.MsgBox(ex.Message);
			}
		}
		
		public static void LoadSettings()
		{
			try {
				WinWrapper parentWnd = new WinWrapper();
				
				OpenFileDialog openFileDialog = new OpenFileDialog();
				InitFileDialog(openFileDialog);
				openFileDialog.Title = "Open Style Settings";
				if (openFileDialog.ShowDialog(parentWnd) == DialogResult.OK) {
					string fileName = openFileDialog.FileName;
					var styles = StyleManager.StyleSchema.DeSerializeFromFile(fileName);
					// DeSerializeFromFile returns null both for a file that no longer exists and
					// for one without a Styles/Style element; either way this throws and the catch
					// below shows the message.
					if (styles == null)
						throw new FormatException(fileName + " holds no Styles/Style element.");
					styles.ApplyToApplication();
					Interaction.MsgBox("Load Finish");
				}
			} catch (Exception ex) {
				Interaction.MsgBox(ex.Message);
			}
		}
		#region StyleItem
		
		public class StyleItem
		{
			private System.Drawing.Color _foreground;
			public System.Drawing.Color Foreground {
				get { return _foreground; }
				set { _foreground = value; }
			}
			private System.Drawing.Color _background;
			public System.Drawing.Color Background {
				get { return _background; }
				set { _background = value; }
			}
			private bool _bold;
			public bool Bold {
				get { return _bold; }
				set { _bold = value; }
			}
			private string _name;
			public string Name {
				get { return _name; }
				set { _name = value; }
			}
			
			public StyleItem()
			{
			}
			public StyleItem(string name, uint foreground, uint background, bool bold)
			{
				Name = name;
				// Inputs are OLE colour values; Convert.ToInt32 throws OverflowException for any
				// value above int.MaxValue, so such a colour fails the whole constructor.
				Foreground = System.Drawing.ColorTranslator.FromOle(Convert.ToInt32(foreground));
				Background = System.Drawing.ColorTranslator.FromOle(Convert.ToInt32(background));
				Bold = bold;
			}
			public static StyleItem DeSerializeFromXml(XmlNode node)
			{
				StyleItem item = new StyleItem();
				// The name is read outside the try block, so a missing name attribute surfaces as
				// a NullReferenceException; inside a schema it is still wrapped by the schema's
				// catch.
				item.Name = node.Attributes["name"].Value;
				// A missing or malformed attribute stops the parsing here, and the item is
				// reported by its name.
				try {
					item.Foreground = System.Drawing.ColorTranslator.FromHtml(node.Attributes["foreground"].Value);
					item.Background = System.Drawing.ColorTranslator.FromHtml(node.Attributes["background"].Value);
					item.Bold = bool.Parse(node.Attributes["bold"].Value);
				} catch (Exception ex) {
					throw new FormatException("The colours of " + item.Name + " cannot be read: " + ex.Message, ex);
				}
				
				return item;
			}
			public void SerializeToXml(XmlTextWriter writer)
			{
				writer.WriteStartElement("FontColorItem");
				writer.WriteAttributeString("name", Name);
				// ToHtml writes the strings that FromHtml in DeSerializeFromXml parses back.
				writer.WriteAttributeString("foreground", System.Drawing.ColorTranslator.ToHtml(Foreground));
				writer.WriteAttributeString("background", System.Drawing.ColorTranslator.ToHtml(Background));
				writer.WriteAttributeString("bold", Bold.ToString());
				writer.WriteEndElement();
			}
		}
		
		#endregion
		
		#region StyleItemCollection
		
		public class StyleItemCollection : CollectionBase
		{
			public StyleItemCollection()
			{
			}
			
			public virtual void Add(StyleItem obj)
			{
				List.Add(obj);
			}

			public virtual void Remove(StyleItem obj)
			{
				List.Remove(obj);
			}
			
			public StyleItem this[int i] {
				get { return (StyleItem) List[i]; }
				set { List[i] = value; }
			}
			
		}
		
		#endregion
		
		public class StyleSchema
		{
			private System.Drawing.Font _font;
			public System.Drawing.Font Font {
				get { return _font; }
				set { _font = value; }
			}
			private StyleItemCollection _styleItems;
			public StyleItemCollection StyleItems {
				get { return _styleItems; }
				set { _styleItems = value; }
			}
			private string _name;
			public string Name {
				get { return _name; }
				set { _name = value; }
			}
			
			
			public StyleSchema(string name)
			{
				// The collection is created here, so StyleItems is not null after construction
				// unless a caller assigns null; Font, in contrast, stays null until set.
				StyleItems = new StyleItemCollection();
				Name = name;
			}
			
			public static StyleSchema DeSerializeFromXml(XmlNode node)
			{
				// The name attribute is required and throws if absent. A failure inside the try
				// block is reported with the style's name, and no partly filled schema is returned.
				StyleSchema schema = new StyleSchema(node.Attributes["name"].Value);
				
				try {
					XmlNode fontNode = node.SelectSingleNode("Font");
					// The size is parsed with the invariant culture, just as it is written, so a
					// file reads the same under every culture.
					schema.Font = new System.Drawing.Font(fontNode.Attributes["family"].Value, float.Parse(fontNode.Attributes["size"].Value, CultureInfo.InvariantCulture));
					// A style without a FontColorItems element yields an empty item list, not an
					// error.
					XmlNodeList itemNodes = node.SelectNodes("FontColorItems/FontColorItem");
					foreach (XmlNode itemNode in itemNodes) {
						schema.StyleItems.Add(StyleItem.DeSerializeFromXml(itemNode));
					}
				} catch (Exception ex) {
					throw new FormatException("The font and colours of " + schema.Name + " cannot be read: " + ex.Message, ex);
				}
				
				return schema;
			}
			public void SerializeToXml(XmlTextWriter writer)
			{
				writer.WriteStartElement("Style");
				writer.WriteAttributeString("name", Name);
				writer.WriteStartElement("Font");
				writer.WriteAttributeString("family", Font.FontFamily.Name);
				writer.WriteAttributeString("characterSet", "0");
				writer.WriteAttributeString("size", Font.Size.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
				
				writer.WriteStartElement("FontColorItems");
				
				foreach (StyleItem item in StyleItems) {
					item.SerializeToXml(writer);
				}
				writer.WriteEndElement();
				writer.WriteEndElement();
			}
			public static StyleSchema DeSerializeFromFile(string filename)
			{
				if (File.Exists(filename)) {
					XmlDocument document = new XmlDocument();
					// With no resolver, external DTDs and entities named in the file are not
					// fetched while loading.
					document.XmlResolver = null;
					document.Load(filename);
					// Only the first Style under the root Styles element is read; further Style
					// elements are ignored.
					var node = document.SelectSingleNode("Styles/Style");
					if (node != null)
						return DeSerializeFromXml(node);
				}
				
				return null;
			}
			public void SaveToFile(string filename)
			{
				// An empty name writes nothing; any other name overwrites an existing file.
				if (filename != "") {
					var writer = new XmlTextWriter(filename, System.Text.Encoding.UTF8);
					// Produces a Styles root wrapping one Style element, the shape
					// DeSerializeFromFile looks for; true marks the declaration standalone.
					writer.WriteStartDocument(true);
					writer.WriteStartElement("Styles");
					SerializeToXml(writer);
					writer.WriteEndElement();
					writer.WriteEndDocument();
					writer.Close();
				}
			}
			public void ApplyToApplication()
			{
				EnvDTE.Properties properties = _ApplicationObjects.DTE.get_Properties("FontsAndColors", "TextEditor");
				Property currentProperty = properties.Item("FontFamily");
				// Font must be set before this call; only its family name and size are applied, so
				// style flags on the font are not carried over.
				currentProperty.Value = this.Font.FontFamily.Name;
				
				currentProperty = properties.Item("FontSize");
				currentProperty.Value = this.Font.Size;
				
				Property fontColorItems = properties.Item("FontsAndColorsItems");
				
				foreach (StyleItem item in _styleItems) {
					// Each item is looked up by its Name in the IDE's item collection through a
					// late-bound index; a null result leaves that item untouched and the loop goes
					// on.
					var target = (ColorableItems)NewLateBinding.LateIndexGet(fontColorItems.Object, new object[] {item.Name}, null);
					if (target != null) {
						target.Foreground = Convert.ToUInt32(System.Drawing.ColorTranslator.ToOle(item.Foreground));
						target.Background = Convert.ToUInt32(System.Drawing.ColorTranslator.ToOle(item.Background));
						target.Bold = item.Bold;
					}
				}
				
			}
			
			public static StyleSchema DeSerializeFromApplication()
			{
				StyleSchema schema = new StyleSchema("default");
				
				// Set font
				string fontFamily = _ApplicationObjects.DTE.get_Properties("FontsAndColors", "TextEditor").Item("FontFamily").Value.ToString();
				// The size comes back as a property value whose string form is parsed with the
				// current culture.
				float fontSize = float.Parse(_ApplicationObjects.DTE.get_Properties("FontsAndColors", "TextEditor").Item("FontSize").Value.ToString());
				schema.Font = new System.Drawing.Font(fontFamily, fontSize);
				
				// Set font color item
				var fontcolors = _ApplicationObjects.DTE.get_Properties("FontsAndColors", "TextEditor").Item("FontsAndColorsItems");
				// Every display item the IDE reports is captured in the IDE's order, and the
				// StyleItem constructor converts its OLE colours.
				foreach (ColorableItems item in (EnvDTE.FontsAndColorsItems)fontcolors.Object) {
					schema.StyleItems.Add(new StyleItem(item.Name, item.Foreground, item.Background, item.Bold));
				}
				return schema;
			}
		}
		
		#region WinWrapper
		//wrap the call of showdialog with the IDE main window.
		public class WinWrapper : IWin32Window
		{
			/// <summary>
			/// Read on each call, so it follows the current main window and fails if DTE has not
			/// been set.
			/// </summary>
			public virtual IntPtr Handle {
				get {
					return _ApplicationObjects.DTE.MainWindow.HWnd;
				}
			}
		}
		#endregion
	}
}
