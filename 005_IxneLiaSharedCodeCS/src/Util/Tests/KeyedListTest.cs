/*
 * Specifies KeyedList, a collection that stores values under unique keys in insertion order,
 * reachable both by key and by integer index. SetUp fills a fresh list before every test with keys
 * added out of order, so position and key order differ: index 0 holds value2, index 1 value3 and
 * index 2 value1. The tests check the ICollection and IList members, which operations are refused
 * (keyless Add, Insert without a key, RemoveAt), and that Clone and GetArrayList give objects
 * separate from the original.
 */
using System;
using System.Collections;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {

	///<summary>
	/// A test fixture for KeyedList.cs
	///</summary>
	[TestFixture]
	public class KeyedListTest {

        private KeyedList keyedList;

        [Test]
        public void Count()
        {
            Assert.AreEqual(3, keyedList.Count);
        } // Count




        [Test]
        public void IsSynchronized()
        {
            Assert.IsFalse(keyedList.IsSynchronized);
        } // IsSynchronized




        [Test]
        public void SyncRoot()
        {
            Assert.IsNotNull(keyedList.SyncRoot);
        } // SyncRoot



        [Test]
        public void CopyTo()
        {    
            object[] arr = new object[keyedList.Count];
            keyedList.CopyTo(arr, 0);
        } // CopyTo



        [Test]
        public void GetEnumerator()
        {
            // Enumeration follows index order, so after three moves Current is the last-added
            // value1; a fourth move fails and Reset starts over.
            IEnumerator enumerator = keyedList.GetEnumerator();

            Assert.IsTrue(enumerator.MoveNext());
            Assert.IsTrue(enumerator.MoveNext());
            Assert.IsTrue(enumerator.MoveNext());

            Assert.AreEqual("value1", enumerator.Current);

            Assert.IsFalse(enumerator.MoveNext());

            enumerator.Reset();
            Assert.IsTrue(enumerator.MoveNext());


        } // GetEnumerator



        [Test]
        public void ICloneable()
        {
            KeyedList one = new KeyedList();
            one.Add("test", "test");

            // The clone and its Values collection are both new objects, not references to the
            // original's.
            KeyedList two = (KeyedList)one.Clone();

            Assert.IsFalse(one.Equals(two));
            Assert.IsFalse(one.Values.Equals(two.Values));

        } // ICloneable







        [Test]
        public void Sort()
        {
            // Keys and values carry the same digits, so sorting by key or by value gives the same
            // order; this test does not tell the two apart.
            keyedList.Sort();
        
            Assert.AreEqual("value1", keyedList[0]);
            Assert.AreEqual("value2", keyedList[1]);
            Assert.AreEqual("value3", keyedList[2]);

        } // Sort


        [Test]
        public void Sort_Comparer()
        {
            // CaseInsensitiveComparer on these lower-case strings gives the same order as the
            // default sort.
            keyedList.Sort(new CaseInsensitiveComparer());
        
            Assert.AreEqual("value1", keyedList[0]);
            Assert.AreEqual("value2", keyedList[1]);
            Assert.AreEqual("value3", keyedList[2]);

        } // Sort_Comparer





        [Test]
        public void IsFixedSize()
        {
            Assert.IsFalse(keyedList.IsFixedSize);
        } // IsFixedSize



        [Test]
        public void IsReadOnly()
        {
            Assert.IsFalse(keyedList.IsReadOnly);
        } // IsReadOnly





        [Test]
        [ExpectedException(typeof(Exception))]
        public void Add()
        {
            // A value without a key is refused.
            keyedList.Add("value4");
        } // Add



        [Test]
        [ExpectedException(typeof(ArgumentException))]
        public void Add_ArgumentException()
        {
            // A duplicate key raises ArgumentException on the second Add.
            keyedList.Add("key4", "value4");
            keyedList.Add("key4", "value4");
        } // Add_ArgumentException


        [Test]
        public void Add_Unsupported()
        {
            // A new key with a value is accepted.
            keyedList.Add("key4", "value4");

        } // Add_Unsupported


        [Test]
        public void Item_SetExistingKey()
        {
            // key3 was added second, so its new value takes index 1 and no key is added.
            keyedList["key3"] = "new";
            Assert.AreEqual("new", keyedList["key3"]);
            Assert.AreEqual("new", keyedList[1]);
            Assert.AreEqual(3, keyedList.Keys.Count);
        } // Item_SetExistingKey




        [Test]
        public void Clear()
        {
            keyedList.Clear();

            Assert.AreEqual(0, keyedList.Count);

        } // Clear





        [Test]
        public void Contains()
        {
            // Contains looks up keys, not values.
            Assert.IsTrue(keyedList.Contains("key2"));
            Assert.IsFalse(keyedList.Contains("key4"));

        } // Contains







        [Test]
        public void IndexOf()
        {
            // IndexOf gives the key's position in insertion order, and -1 rather than an exception
            // for a missing key.
            Assert.AreEqual(0, keyedList.IndexOf("key2"));
            Assert.AreEqual(1, keyedList.IndexOf("key3"));
            Assert.AreEqual(2, keyedList.IndexOf("key1"));
            Assert.AreEqual(-1, keyedList.IndexOf("invalidkey"));

        } // IndexOf






        [Test]
        [ExpectedException(typeof(Exception))]
        public void Insert()
        {
            // Insert without a key is refused; Insert_WithKey shows the keyed form.
            keyedList.Insert(0, null);

        } // Insert


        [Test]
        public void Insert_WithKey()
        {
            // The value inserted at index 1 is found there, by key and by position, and removed by key.
            keyedList.Insert(1, "key4", "value4");
            Assert.AreEqual("value4", keyedList[1]);
            Assert.AreEqual(1, keyedList.IndexOf("key4"));
            keyedList.Remove("key4");
            Assert.AreEqual("value3", keyedList[1]);
            Assert.IsFalse(keyedList.Contains("key4"));
        } // Insert_WithKey









        [Test]
        public void Remove()
        {

            Assert.AreEqual(3, keyedList.Count);

            keyedList.Remove("key1");

            Assert.AreEqual(2, keyedList.Count);

        } // Remove




        [Test]
        [ExpectedException(typeof(ArgumentOutOfRangeException))]
        public void RemoveAt_GreaterThanCount()
        {
            // Index 3 equals Count, one past the last item, so it is out of range, as is -1.
            keyedList.RemoveAt(3);
        } // RemoveAt_GreaterThanCount


        [Test]
        [ExpectedException(typeof(ArgumentOutOfRangeException))]
        public void RemoveAt_LessThanZero()
        {
            keyedList.RemoveAt(-1);
        } // RemoveAt_LessThanZero




        [Test]
        [ExpectedException(typeof(Exception))]
        public void RemoveAt()
        {
            // Even a valid index is refused, so removal goes by key through Remove, not by
            // position.
            keyedList.RemoveAt(2);
        } // RemoveAt




        [Test]
        public void GetArrayList()
        {
        
            // GetArrayList returns the values in index order.
            ArrayList list = keyedList.GetArrayList();

            Assert.AreEqual("value2", list[0]);
            Assert.AreEqual("value3", list[1]);
            Assert.AreEqual("value1", list[2]);

            // Changing the returned list leaves the KeyedList unchanged, so the list is a copy,
            // not a view.
            list[0] = "sdfasdf";
            Assert.IsFalse(keyedList[0].Equals("sdfasdf"));

        } // GetArrayList




        [Test]
        public void KeysAndValues()
        {
        
            // Keys and Values are copied into string arrays; the asserts pin their order, and each
            // value stays at the same position as its key.
            ICollection keys    = keyedList.Keys;
            ICollection values  = keyedList.Values;

            string[] keysAsStrings = new string[keys.Count];
            string[] valuesAsStrings = new string[values.Count];

            keys.CopyTo(keysAsStrings, 0);
            values.CopyTo(valuesAsStrings, 0);

            Assert.AreEqual("key1", keysAsStrings[0]);
            Assert.AreEqual("key3", keysAsStrings[1]);
            Assert.AreEqual("key2", keysAsStrings[2]);

            Assert.AreEqual("value1", valuesAsStrings[0]);
            Assert.AreEqual("value3", valuesAsStrings[1]);
            Assert.AreEqual("value2", valuesAsStrings[2]);

            // Keys and Values report the same count as the list itself.
            Assert.AreEqual(3, keyedList.Keys.Count);
            Assert.AreEqual(3, keyedList.Values.Count);

        } // KeysAndValues


        [Test]
        [ExpectedException(typeof(ArgumentOutOfRangeException))]
        public void Remove_ArgumentException()
        {
            // A missing key on Remove raises ArgumentOutOfRangeException, not ArgumentException.
            keyedList.Remove("key4");
        } // Remove_ArgumentException








        [SetUp]
        public void SetUp()
        {
            // Keys go in as key2, key3, key1, so insertion order differs from sorted order and the
            // index-based tests can tell the two apart.
            keyedList = new KeyedList();
            
            keyedList.Add("key2", "value2");
            keyedList.Add("key3", "value3");
            keyedList.Add("key1", "value1");
        } // setup

        /// <summary>
        /// Tear down
        /// </summary>
        [TearDown]
        public void TearDown() 
        {
        } // teardown

        /// <summary>
        /// Test fixture set up
        /// </summary>
        [TestFixtureSetUp()]
        public void TestFixtureSetUp() 
        {
        } // testfixturesetup

        /// <summary>
        /// Test fixture tear down
        /// </summary>
        [TestFixtureTearDown()]
        public void TestFixtureTearDown() 
        {
        } // testfixtureteardown

	} // class
} // namespace
