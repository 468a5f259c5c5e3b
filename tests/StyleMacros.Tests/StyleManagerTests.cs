// StyleMacros.StyleManager's SaveSettings and LoadSettings, run through the IDE stand-in on options
// kept in the registry, reset first.
using System.IO;
using Microsoft.Win32;
using Xunit;

public class StyleManagerTests
{
	static void Run(string macro, params string[] answers)
	{
		foreach (string answer in answers)
			Devenv.Ide.Answers.Enqueue(answer);
		Devenv.Ide.Dte.ExecuteCommand("Macros.StyleMacros.StyleManager." + macro);
	}

	[Fact]
	public void LoadSettingsUndoesAChangeSinceSaveSettings()
	{
		Registry.CurrentUser.DeleteSubKeyTree(Devenv.Ide.RegistryRoot + @"\Options", false);
		Devenv.Ide.Start();
		string file = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid() + ".vss7");
		var page = Devenv.Ide.Dte.get_Properties("FontsAndColors", "TextEditor");
		var keyword = ((EnvDTE.FontsAndColorsItems)page.Item("FontsAndColorsItems").Object).Item("Keyword");
		Run("SaveSettings", file, "OK");
		// An item that the editor does not know, before those it does, is skipped.
		File.WriteAllText(file, File.ReadAllText(file).Replace("<FontColorItem name=\"Plain Text\"", "<FontColorItem name=\"Brace Matching\" foreground=\"Red\" background=\"White\" bold=\"False\" /><FontColorItem name=\"Plain Text\""));
		page.Item("FontSize").Value = 14;
		keyword.Foreground = 0;
		Run("LoadSettings", file, "OK");
		File.Delete(file);
		Assert.Equal((short)10, page.Item("FontSize").Value);
		Assert.Equal(0xFF0000u, keyword.Foreground);
	}
}
