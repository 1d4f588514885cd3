/*
 * Tests ActionHistory: DoAction runs a do delegate and, if it returns true, keeps it with its undo
 * delegate. Undo and Redo then step through the kept entries while Updated reports each change.
 * ActionHistoryPath builds a slash-separated chain and reads it back from its text.
 */
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using Xunit;

namespace ELDENIA.Arena.UI.Tests
{
    /// <summary>The undo history every scene edit goes through.</summary>
    public class UndoTests
    {
        [Fact]
        public void UndoAndRedoWalkTheHistoryAndANewActionDropsTheUndoneOnes()
        {
            ActionHistory history = new ActionHistory();
            List<ActionHistoryUpdateType> updates = new List<ActionHistoryUpdateType>();
            history.Updated += (h, t) => updates.Add(t);
            int value = 0;

            // Each pair sets value forward and back, so after both actions value is 2 and the
            // history holds two entries.
            Assert.True(history.DoAction(s => { value = 1; return true; }, s => { value = 0; return true; }));
            Assert.True(history.DoAction(s => { value = 2; return true; }, s => { value = 1; return true; }));
            // Undo runs the second entry's undo delegate, taking value from 2 to 1, and
            // LastDoneIndex points at the first entry, 0.
            Assert.True(history.Undo());
            Assert.Equal(1, value);
            Assert.Equal(0, history.LastDoneIndex);
            Assert.True(history.Redo());
            Assert.Equal(2, value);
            history.Undo();
            history.Undo();
            Assert.Equal(0, value);
            // With both entries undone there is nothing left to undo, so Undo returns false.
            Assert.False(history.Undo());

            // A new action after undoing replaces the undone ones.
            history.DoAction(s => { value = 5; return true; }, s => { value = 0; return true; });
            // The two undone entries are dropped and only the new one is left, so Redo has nothing
            // to redo.
            Assert.Equal(1, history.Count);
            Assert.False(history.Redo());
            // Added (New) for each action kept, StepChanged (Undo) for each step undone or redone.
            Assert.Equal("0 0 1 1 1 1 0", string.Join(" ", updates.ConvertAll(u => ((int)u).ToString())));
        }

        [Fact]
        public void AFailedActionIsNotKeptAndADoneOneIsNotRunAgain()
        {
            ActionHistory history = new ActionHistory();
            // A do delegate that returns false makes DoAction return false, and nothing is kept.
            Assert.False(history.DoAction(s => false, s => true));
            Assert.Equal(0, history.Count);

            int runs = 0;
            // CreateDone marks the item as already done, so DoAction stores it without running it;
            // only the Redo after Undo calls it.
            history.DoAction(ActionHistoryItem.CreateDone(s => { runs++; return true; }, s => true));
            Assert.Equal(0, runs);
            history.Undo();
            history.Redo();
            Assert.Equal(1, runs);
        }

        [Fact]
        public void AHistoryPathReadsBackFromItsText()
        {
            ActionHistoryPath path = new ActionHistoryPath("Resource");
            // The second SetNext appends after "2" instead of replacing it, as the joined text
            // shows.
            path.SetNext(new ActionHistoryPath("2"));
            path.SetNext(new ActionHistoryPath("SeizeArea"));
            Assert.Equal("Resource/2/SeizeArea", path.ToString());

            ActionHistoryPath read = ActionHistoryPath.FromString(path.ToString());
            Assert.Equal("Resource", read.Path);
            Assert.Equal("2", read.Next.Path);
            Assert.Equal("SeizeArea", read.Next.Next.Path);
            Assert.Null(read.Next.Next.Next);
        }
    }
}
