/*
 * Tests the generic Set<string> collection: adding unique and repeated items, single and bulk
 * removal, Clear, Contains, the copy constructors, and how Add, Remove and Contains treat null.
 * Most tests build an expected set from a string array and compare it with the set under test
 * through AssertSetsAreEqual. The checks therefore also rely on the array constructor, Count and
 * Contains working. Each test builds its own sets, so no state passes from one test to another.
 */
using System;
using System.Collections.Generic;

using NUnit.Framework;

namespace TorvaZa.SolviTo.FTActivationBoost.UnitTests
{
    [TestFixture]
    public class TestSet
    {
        // Compares two sets to make sure they're equal.
        private void AssertSetsAreEqual( Set<string> setExpected,
                                         Set<string> setTest )
        {
            // Verify the counts are the same
            Assert.AreEqual( setExpected.Count, setTest.Count,
                             "Set did not contain the expected number of elements" );

            // Then verify that every element from the expected set is also in the
            // set under test. Counts don't match if there are extra elements
            // in setTest...
            foreach (string expected in setExpected)
            {
                // Equal counts plus every expected item being present means equal contents,
                // because a set holds no repeats; for example, {one,two,three} against
                // {one,two,four} passes the count check but fails here on "three".
                if (!setTest.Contains( expected ))
                {
                    // Assert.Fail ends the test at the first missing item and puts that item's
                    // text into the message.
                    Assert.Fail( "Set did not contain expected item \"{0}\"", expected );
                }
            }
        }

        [Test]
        public void Test_AddUnique()
        {
            // Set up an empty set
            Set<string> set = new Set<string>();

            // Add several unique items to it
            set.Add( "one" );
            set.Add( "two" );
            set.Add( "three" );

            // Assert that the final addition yielded the expected results...
            AssertSetsAreEqual( new Set<string>( new string[] { "one", "two", "three" } ),
                                set );
        }

        /// <summary>
        /// Five Add calls with three distinct strings must leave Count at 3, so a repeated Add
        /// neither throws nor stores a second copy.
        /// </summary>
        [Test]
        public void Test_AddDuplicates()
        {
            // Set up an empty set
            Set<string> set = new Set<string>();

            // Add several overlapping items to it
            set.Add( "one" );
            set.Add( "two" );
            // "one" is already present, so this call must leave the set unchanged.
            set.Add( "one" );
            set.Add( "three" );
            set.Add( "two" );

            // Assert that the final addition yielded the expected results...
            AssertSetsAreEqual( new Set<string>( new string[] { "one", "two", "three" } ),
                                set );
        }

        /// <summary>
        /// Removes items from the middle, the end and the front, plus items that are absent. The
        /// set's contents are checked after every step, and each bool result must say whether the
        /// item was there.
        /// </summary>
        [Test]
        public void Test_Remove()
        {
            // Set up a set with elements in it
            Set<string> set = new Set<string>( new string[] { "one", "two", "three", "four" } );

            // Remove an element in the middle
            bool found = set.Remove( "two" );
            Assert.IsTrue( found, "Expected Remove to return true for success (removing two)" );
            AssertSetsAreEqual( new Set<string>( new string[] { "one", "three", "four" } ),
                                set );

            // Remove another element in the middle
            found = set.Remove( "three" );
            Assert.IsTrue( found, "Expected Remove to return true for success (removing three)" );
            AssertSetsAreEqual( new Set<string>( new string[] { "one", "four" } ),
                                set );

            // Remove a non-existent element
            found = set.Remove( "BONK!" );
            // A failed removal must also leave the contents as they were, so the same {one,four}
            // is compared again.
            Assert.IsFalse( found, "Expected Remove to return false for failure (removing BONK!)" );
            AssertSetsAreEqual( new Set<string>( new string[] { "one", "four" } ),
                                set );

            // Remove an element at the end
            found = set.Remove( "four" );
            Assert.IsTrue( found, "Expected Remove to return true for success (removing four)" );
            AssertSetsAreEqual( new Set<string>( new string[] { "one" } ),
                                set );

            // Remove an element from the beginning
            found = set.Remove( "one" );
            Assert.IsTrue( found, "Expected Remove to return true for success (removing one)" );
            // Removing the last item must bring Count to 0, the same as a newly constructed empty
            // set.
            AssertSetsAreEqual( new Set<string>(),
                                set );

            // Remove an element from the set one last time, after it's empty...
            found = set.Remove( "WONK!" );
            // Remove on an empty set must return false rather than throw.
            Assert.IsFalse( found, "Expected Remove to return false for failure (removing WONK!)" );
        }

        [Test]
        public void Test_Clear()
        {
            Set<string> set = new Set<string>( new string[] { "one", "two", "three", "four" } );
            set.Clear();

            // Only Count is checked here, so Contains is not tested after Clear.
            Assert.AreEqual( 0, set.Count, "Clear didn't remove all the items from the set" );
        }

        [Test]
        public void Test_Contains()
        {
            Set<string> set = new Set<string>( new string[] { "one", "two", "three" } );

            Assert.IsTrue( set.Contains( "one" ), "Set should've contained \"one\"" );
            Assert.IsTrue( set.Contains( "two" ), "Set should've contained \"two\"" );
            Assert.IsTrue( set.Contains( "three" ), "Set should've contained \"three\"" );
            // This negative case makes sure Contains does not simply return true for everything.
            Assert.IsFalse( set.Contains( "four" ), "Hey, \"four\" isn't in the set! What gives?" );
        }

        [Test]
        [ExpectedException( typeof( ArgumentNullException ) )]
        public void Test_AddingNullThrowsException()
        {
            Set<string> set = new Set<string>( new string[] { "one", "two", "three" } );

            string nullString = null;
            // The test passes only if ArgumentNullException escapes this call, as the
            // ExpectedException attribute requires.
            set.Add( nullString );
        }

        [Test]
        public void Test_RemovingNullFailsGracefully()
        {
            Set<string> set = new Set<string>( new string[] { "one", "two", "three" } );

            string nullString = null;
            // Unlike Add, Remove must take null quietly and return false.
            bool result = set.Remove( nullString );
            Assert.IsFalse( result, "Expected \"Remove( null )\" to return false" );
        }

        [Test]
        public void Test_ContainsNullFailsGracefully()
        {
            Set<string> set = new Set<string>( new string[] { "one", "two", "three" } );

            // Contains must also take null without throwing and report it as absent.
            bool result = set.Contains( null );
            Assert.IsFalse( result, "Expected \"Contains( null )\" to return false" );
        }

        [Test]
        public void Test_CopyConstructor()
        {
            List<string> newElements = new List<string>();
            newElements.Add( "five" );
            newElements.Add( "six" );
            newElements.Add( "seven" );
            // This builds the set from a List<string> instead of an array, using a different
            // constructor path.
            Set<string> newSet = new Set<string>( newElements );
            AssertSetsAreEqual( new Set<string>( new string[] { "five", "six", "seven" } ),
                                newSet );

            // Test the case where we copy another set by constructor
            Set<string> other = new Set<string>( newSet );
            AssertSetsAreEqual( new Set<string>( new string[] { "five", "six", "seven" } ),
                                newSet );
        }

        [Test]
        public void Test_BulkAdd()
        {
            Set<string> set = new Set<string>( new string[] { "one", "two", "three", "four" } );
            List<string> newElements = new List<string>();
            newElements.Add( "five" );
            newElements.Add( "six" );
            newElements.Add( "seven" );
            // The overload that takes a list adds each of its items, so the set grows from four to
            // seven.
            set.Add( newElements );
            AssertSetsAreEqual( new Set<string>( new string[] { "one", "two", "three", "four",
                                                                "five", "six", "seven" } ),
                                set );
        }

        [Test]
        public void Test_BulkRemove()
        {
            Set<string> set = new Set<string>( new string[] { "one", "two", "three", "four",
                                                              "five", "six", "seven" } );
            List<string> victims = new List<string>();
            victims.Add( "five" );
            victims.Add( "six" );
            victims.Add( "seven" );
            // The list overload of Remove drops each listed item; its return value is not checked
            // here.
            set.Remove( victims );
            AssertSetsAreEqual( new Set<string>( new string[] { "one", "two", "three", "four" } ),
                                set );
        }
    }
}
