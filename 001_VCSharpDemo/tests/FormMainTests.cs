/*
 * Drives FormMain end to end: each test sets NOX2_KEYS, which Nox2AppApis.NoxFind rereads on every
 * call, then clicks btnDemo on a shown form and compares the list box lines.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace VCSharpDemo
{
	/// <summary>
	/// Clicks Demo on a shown FormMain with the keys set in NOX2_KEYS and reads the list box.
	/// </summary>
	public class FormMainTests
	{
		private static string[] ClickDemo(string keys)
		{
			// Passing null removes the variable, so NoxFind finds no key.
			Environment.SetEnvironmentVariable("NOX2_KEYS", keys);
			using (FormMain form = new FormMain()) {
				// PerformClick acts only on a visible button, so the form must be shown first.
				form.Show();
				((Button)form.Controls["btnDemo"]).PerformClick();
				return ((ListBox)form.Controls["listMsg"]).Items.Cast<string>().ToArray();
			}
		}

		[Fact]
		public void DemoRunsEveryStepOnTheFirstOfTwoKeys()
		{
			Assert.Equal(new[] {
				"Find 2 Nox Keys!", "GetUID  Successfuflly!", "Open Key Successfuflly!",
				"Write storage Successfuflly!", "Read storage Successfuflly!",
				"Write Memory Successfuflly!", "Read Memory Successfuflly!", "Closed!" },
				ClickDemo("0123456789ABCDEF=<NOX_OPEN_CODE>;FEDCBA9876543210=other"));
		}

		[Fact]
		public void DemoWithNoKeyListsOnlyNotFound()
		{
			Assert.Equal(new[] { "Not Found Nox Keys!" }, ClickDemo(null));
		}

		[Fact]
		public void DemoWithAWrongOpenCodeStopsAtNoxOpen()
		{
			// Expects the find line, the UID line, then the NoxOpen failure, with any nonzero
			// error code.
			string[] lines = ClickDemo("0123456789ABCDEF=wrong");
			Assert.Equal(3, lines.Length);
			Assert.Matches(@"^NoxOpen fail, error code = [1-9]\d*$", lines[2]);
		}
	}
}
