// StyleMacros' style files: what StyleSchema.SaveToFile writes, DeSerializeFromFile reads back.
using System;
using System.Drawing;
using System.IO;
using StyleMacros;
using Xunit;

public class StyleSchemaTests
{
	/// <summary>
	/// Flattens a schema into one string: name, font family and size, then each item's name, OLE
	/// colors and bold flag in list order, so one Assert.Equal compares whole schemas.
	/// </summary>
	static string Describe(StyleManager.StyleSchema schema)
	{
		string text = schema.Name + " " + schema.Font.FontFamily.Name + " " + schema.Font.Size;
		foreach (StyleManager.StyleItem item in schema.StyleItems)
			text += "; " + item.Name + " " + ColorTranslator.ToOle(item.Foreground) + " " + ColorTranslator.ToOle(item.Background) + " " + item.Bold;
		return text;
	}

	[Fact]
	public void SavedFileReadsBackTheSameFontAndItems()
	{
		var schema = new StyleManager.StyleSchema("mine");
		schema.Font = new Font(FontFamily.GenericMonospace, 10.5F);
		schema.StyleItems.Add(new StyleManager.StyleItem("Comment", 0x8000, 0xFFFFFF, false));
		schema.StyleItems.Add(new StyleManager.StyleItem("Keyword", 0xFF0000, 0x20304, true));
		// GetTempFileName creates an empty file that SaveToFile then writes; the finally block
		// deletes it even when the assertion fails.
		string fileName = Path.GetTempFileName();
		try {
			schema.SaveToFile(fileName);
			Assert.Equal(Describe(schema), Describe(StyleManager.StyleSchema.DeSerializeFromFile(fileName)));
		} finally {
			File.Delete(fileName);
		}
	}

	[Fact]
	public void MissingFileReadsAsNull()
	{
		// A fresh Guid name in the temp folder points at no existing file, and the test expects
		// null back rather than an exception.
		Assert.Null(StyleManager.StyleSchema.DeSerializeFromFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".vss8")));
	}
}
