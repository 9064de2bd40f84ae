/*
 * Tests the window and shortcut collections through RadWindowManager. Windows are looked up by
 * object, ID or position, and the manager's Controls follow adds, inserts and removals. Range
 * arguments are checked, and the shortcut collection renders the client array literal and accepts
 * only WindowShortcut items.
 */
using System;
using System.Collections;
using System.Web.UI.WebControls;
using Telerik.WebControls;
using Xunit;

public class WindowCollectionTests
{
	/// <summary>
	/// Sets the ID because the string indexer finds windows by it.
	/// </summary>
	private static RadWindow Window(string id)
	{
		RadWindow window = new RadWindow();
		window.ID = id;
		return window;
	}

	[Fact]
	public void IndexesByWindowIdAndInt_AndAddMakesTheWindowAChildOfTheManager()
	{
		RadWindowManager manager = new RadWindowManager();
		RadWindow first = Window("First"), second = Window("Second");
		manager.Windows.Add(first);
		manager.Windows.Add(second);

		Assert.Same(second, manager.Windows[second]);
		Assert.Same(second, manager.Windows["Second"]);
		Assert.Same(first, manager.Windows[0]);
		// The ID lookup is case-sensitive: "second" does not match "Second".
		Assert.Equal(-1, manager.Windows.IndexOf("second"));
		Assert.True(manager.Controls.Contains(first) && manager.Controls.Contains(second));
	}

	[Fact]
	public void OtherIndexTypesAreRefused()
	{
		RadWindowManager manager = new RadWindowManager();
		manager.Windows.Add(Window("First"));
		// A double is not a RadWindow, a string or an int, so the indexer throws.
		ArgumentException error = Assert.Throws<ArgumentException>(() => manager.Windows[1.0]);
		Assert.Contains("RadWindow object, string or an integer", error.Message);
	}

	[Fact]
	public void RemoveRangeAndSortCheckTheirRange()
	{
		RadWindowManager manager = new RadWindowManager();
		RadWindow[] windows = { Window("A"), Window("B"), Window("C") };
		manager.Windows.AddRange(windows);
		IComparer comparer = Comparer.Default;

		Assert.Throws<ArgumentOutOfRangeException>(() => manager.Windows.RemoveRange(-1, 1));
		Assert.Throws<ArgumentOutOfRangeException>(() => manager.Windows.RemoveRange(0, -1));
		// Negative arguments give ArgumentOutOfRangeException, but a valid start and count that
		// run past the end (2 + 2 > 3) give a plain ArgumentException; Sort(1, 3) below fails the
		// same way.
		Assert.Throws<ArgumentException>(() => manager.Windows.RemoveRange(2, 2));
		Assert.Throws<ArgumentOutOfRangeException>(() => manager.Windows.Sort(-1, 1, comparer));
		Assert.Throws<ArgumentOutOfRangeException>(() => manager.Windows.Sort(0, -1, comparer));
		Assert.Throws<ArgumentException>(() => manager.Windows.Sort(1, 3, comparer));

		// Removing A and B leaves C both in the collection and as the manager's only child
		// control.
		manager.Windows.RemoveRange(0, 2);
		Assert.Equal(new[] { windows[2] }, manager.Windows.ToArray());
		Assert.Same(windows[2], Assert.Single(manager.Controls));
	}

	[Fact]
	public void InsertRemoveAtAndClearLeaveTheTemplatesLabelInPlace()
	{
		RadWindowManager manager = new RadWindowManager();
		Label templates = new Label();
		RadWindow first = Window("First"), second = Window("Second"), inserted = Window("Inserted");
		manager.Windows.Add(first);
		manager.Windows.Add(second);
		// A non-window control at position 0 shifts every window by one within Controls.
		manager.Controls.AddAt(0, templates);

		manager.Windows.Insert(1, inserted);
		// Window index 1 lands at Controls[2] because the label occupies slot 0.
		Assert.Same(inserted, manager.Controls[2]);
		manager.Windows.RemoveAt(0);
		Assert.Equal(new[] { inserted, second }, manager.Windows.ToArray());
		Assert.False(manager.Controls.Contains(first));
		Assert.Same(templates, manager.Controls[0]);
		manager.Windows.Clear();
		// Clear removes only the windows and leaves the label.
		Assert.Same(templates, Assert.Single(manager.Controls));
	}
}

public class WindowShortcutCollectionTests
{
	[Fact]
	public void TheManagerSeedsThreeDefaultShortcutsInClientOrder()
	{
		// The constructor seeds three shortcuts, and this test fixes their order as the client
		// receives it.
		Assert.Equal("[[\"FocusNextWindow\",\"CTRL+TAB\"],[\"MinimizeAll\",\"CTRL+F2\"],[\"EscapeActiveWindow\",\"ESC\"]]",
			new RadWindowManager().Shortcuts.ToString());
	}

	[Fact]
	public void ToStringWithNoneAndOne()
	{
		WindowShortcutCollection shortcuts = new WindowShortcutCollection();
		// With no shortcuts the result is an empty array literal, not an empty string.
		Assert.Equal("[]", shortcuts.ToString());
		shortcuts.Add(new WindowShortcut("RestoreAll", "ALT+F3"));
		Assert.Equal("[[\"RestoreAll\",\"ALT+F3\"]]", shortcuts.ToString());
	}

	[Fact]
	public void OnlyShortcutsAreAccepted()
	{
		IList shortcuts = new WindowShortcutCollection();
		// The non-generic IList lets a string be passed, and the collection rejects it.
		Assert.Throws<ArgumentException>(() => shortcuts.Add("CTRL+F2"));
	}
}
