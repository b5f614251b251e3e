/*
 * Checks how the delayed statistics builder totals completed counts, both as a single total and
 * per worktype id. Four worktype rows are built, two of them with the same id "stat2", and each
 * grouping mode is checked on that list. SetUp gives each test a new builder.
 */
using System;
using System.Collections;

using NUnit.Framework;

using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Voices;

using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture]
	public class VoiceStatisticsBuilderDelayedTest
    {
        /// <summary>
        /// A new builder is created in SetUp before each test.
        /// </summary>
        VoiceStatisticsBuilderDelayed vsbd;        

        [Test]
        public void BuildStatistics()
        {
            ArrayList vswList = new ArrayList();

            VoiceWorktype vsw = new VoiceWorktype();
            vsw.id = "stat";
            vsw.totalCompleted = 1;
            vswList.Add(vsw);

            vsw = new VoiceWorktype();
            vsw.id = "stat2";
            vsw.totalCompleted = 2;
            vswList.Add(vsw);

            vsw = new VoiceWorktype();
            vsw.id = "stat3";
            vsw.totalCompleted = 3;
            vswList.Add(vsw);

            // The second "stat2" row, with a count of 1, checks that rows with the same id are
            // merged: 2 plus 1 gives 3.
            vsw = new VoiceWorktype();
            vsw.id = "stat2";
            vsw.totalCompleted = 1;
            vswList.Add(vsw);

            // VoiceStatisticsBuilderDelayed.GroupBy.None
            ArrayList vsList = vsbd.BuildStatistics(
                vswList
                , VoiceStatisticsBuilderDelayed.GroupBy.None);

            // With no grouping, all four rows add into the first entry: 1 + 2 + 3 + 1 = 7.
            VoiceStatistics vs = (VoiceStatistics)vsList[0];
            Assert.AreEqual(7, vs.CompletedCount);
            // Worktype
            vsList = vsbd.BuildStatistics(
                vswList
                , VoiceStatisticsBuilderDelayed.GroupBy.Worktype);

            // The cases are matched by id because the test does not depend on the order of the
            // groups.
            foreach (VoiceStatistics o in vsList)
            {
                switch (o.Id)
                {
                    case "stat":
                        Assert.AreEqual(1, o.CompletedCount);
                        break;
                    case "stat2":
                        Assert.AreEqual(3, o.CompletedCount);
                        break;
                    case "stat3":
                        Assert.AreEqual(3, o.CompletedCount);
                        break;
                }
            }

            // The four rows collapse into three groups because the two "stat2" rows merge.
            Assert.AreEqual(3, vsList.Count);
        }
        
        [SetUp]
        public void SetUp()
        {
            vsbd = new VoiceStatisticsBuilderDelayed();
        }
        
        [TearDown]
        public void TearDown()
        {
        }
    }
}
