/*
 * End-to-end xUnit tests that call the data-service client classes (DataFeeds, Utilities, ZipData,
 * Account) against the local service process started by ServiceFixture, using fixed demo and trial
 * credentials. Each test reads the returned DataSets by position: Tables[0] holds one row of plan
 * or usage figures, and Tables[1] holds one row per requested data point in the caller's order.
 * Several tests depend on the cache: a point answered once is expected to come back marked
 * "CACHED" and is not counted again. The last test checks the EnumExtensions helpers against a
 * small nested enum.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Net;
using Xunit;

namespace ZenvaNix.DataService.Tests
{
    /// <summary>
    /// IClassFixture gives every test in this class one shared ServiceFixture, so they all talk to
    /// the same service process, and the cached points and usage counts left by one test stay
    /// visible to later tests.
    /// </summary>
    public class DataServiceTests : IClassFixture<ServiceFixture>
    {
        private const string User = "demo@zenvanix.example";
        private const string Password = "Demo-Pass-1";

        /// <summary>
        /// Only First_One carries a Name attribute. As the first member it has value 0, so it is
        /// also default(Sample).
        /// </summary>
        public enum Sample
        {
            [Name("first one")]
            First_One,
            Second
        }

        [Fact]
        public void GetDataFeeds_GivesTheFeedsFields()
        {
            var feeds = new DataFeeds().GetDataFeeds(User, Password);

            // The column names are compared as an ordered sequence, so reordering the feed table's
            // columns fails this test.
            Assert.Equal(new[] { "FeedId", "FeedName", "FieldId", "FieldName", "FieldDisplayName" }, feeds.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            var street = feeds.Rows.Cast<DataRow>().Single(r => (string)r["FieldName"] == "sname");
            Assert.Equal("JALRARENZip4Data", street["FeedName"]);
            Assert.Equal("Street Name", street["FieldDisplayName"]);
        }

        [Fact]
        public void GetAddressFields_GivesTheAddressFields()
        {
            var fields = new DataFeeds().GetAddressFields(User, Password);

            Assert.Contains("9digit_zip", fields.Rows.Cast<DataRow>().Select(r => (string)r["FieldName"]));
        }

        [Fact]
        public void VerifyAddress_KeepsTheInputOrderAndAnswersCachedPointsWithoutTheService()
        {
            // The first and fourth points are identical, so the expected rows show a repeated
            // point answered again in its own position.
            var points = new List<string> { "233 S Wacker Dr Ste 9900;Chicago IL 60606", "1 Nowhere Rd;Lost KS 00000", "100 Mount Pleasant Tpke; Randolph NJ 07869", "233 S Wacker Dr Ste 9900;Chicago IL 60606" };

            var result = new Utilities().VerifyAddress(User, Password, points);

            Assert.Equal("Standard", result.Tables[0].Rows[0]["DataplanName"]);
            var rows = result.Tables[1].Rows.Cast<DataRow>().ToList();
            Assert.Equal(points, rows.Select(r => (string)r["DataPointRequest"]));
            Assert.Equal(new[] { "60606-6306", "", "07869-4212", "60606-6306" }, rows.Select(r => r["NineDigitZipcode"].ToString()));
            // A point with no match still gets a row, with an empty NineDigitZipcode and an
            // error_message that begins "No data found".
            Assert.StartsWith("No data found", rows[1]["error_message"].ToString());

            // The other user and wrong password are expected to be ignored for a point already
            // answered: the reply is marked CACHED in UsageRange.
            var again = new Utilities().VerifyAddress("someone@else.example", "wrong", points.Take(1).ToList());
            Assert.Equal("CACHED", again.Tables[0].Rows[0]["UsageRange"]);
            Assert.Equal("STE 9900", again.Tables[1].Rows[0]["SuiteOut"]);
        }

        [Fact]
        public void ZipData_AnswersEachFeedInTheCallersOrder()
        {
            var zipData = new ZipData();

            // The repeated "20500-0003" keeps both of its positions, giving PENNSYLVANIA first and
            // third.
            var zip4 = zipData.GetZip4(User, Password, new[] { "20500-0003", "07869-4212", "20500-0003" }).Tables[1].Rows.Cast<DataRow>();
            Assert.Equal(new[] { "PENNSYLVANIA", "MOUNT PLEASANT", "PENNSYLVANIA" }, zip4.Select(r => r["sname"]));

            var canadian = zipData.GetCanadian(User, Password, new List<string> { "K1A 0B1", "Z9Z 9Z9" }).Tables[1].Rows.Cast<DataRow>().ToList();
            Assert.Equal("OTTAWA", canadian[0]["cityname"]);
            Assert.Equal("No data found for 'Z9Z 9Z9'", canadian[1]["error_message"]);

            var tiger = zipData.GetTiger(User, Password, new[] { "60606-6306" });
            Assert.Equal("111893401", tiger.Tables[1].Rows[0]["tlid"]);
            // The Tiger answer must not be marked CACHED, so a cache hit for the same zip on
            // another feed is not expected to carry over.
            Assert.NotEqual("CACHED", tiger.Tables[0].Rows[0]["UsageRange"]);
        }

        [Fact]
        public void ZipData_SendsOnlyUncachedPointsAndCountsThemAgainstThePlan()
        {
            const string trialUser = "trial@zenvanix.example", trialPassword = "Trial-Pass-2";
            var account = new Account();
            var zipData = new ZipData();

            // Three points contain only two distinct ones, so TotalUsed is 2. With 18 remaining,
            // the trial plan's limit comes to 2 + 18 = 20.
            var first = zipData.GetCanadian(trialUser, trialPassword, new[] { "A0A 1A0", "A0A 1A0", "M5V 3L9" });
            Assert.Equal(2L, first.Tables[0].Rows[0]["TotalUsed"]);
            Assert.Equal(18L, first.Tables[0].Rows[0]["TotalRemaining"]);

            // The lowercase point with a trailing space is expected to match the cached "M5V 3L9".
            var cached = zipData.GetCanadian(trialUser, trialPassword, new[] { "m5v 3l9 " });
            Assert.Equal("CACHED", cached.Tables[0].Rows[0]["UsageRange"]);
            Assert.Equal("TORONTO", cached.Tables[1].Rows[0]["cityname"]);

            // The trailing true sends both points even though "M5V 3L9" is cached, so that point
            // is counted a second time.
            var overridden = zipData.GetCanadian(trialUser, trialPassword, new[] { "M5V 3L9", "K1A 0B1" }, true);
            Assert.Equal(2, overridden.Tables[1].Rows.Count);

            var usage = account.ReadUsage(trialUser, trialPassword, true);
            // 4 = 2 from the first call + 0 from the cached call + 2 from the overridden call; the
            // log below lists them in that order.
            Assert.Equal(4L, usage.TotalUsed);
            Assert.Equal(new[] { "A0A 1A0", "M5V 3L9", "M5V 3L9", "K1A 0B1" }, usage.DataRequests.Select(r => r.DataPoint));
            Assert.All(usage.DataRequests, r => Assert.Equal("JALRARENCanadianData", r.FeedName));
            // Passing false leaves DataRequests null instead of returning an empty list.
            Assert.Null(account.ReadUsage(trialUser, trialPassword, false).DataRequests);
        }

        [Fact]
        public void Account_ReadsTheRefusedLicenseAndTheUsage()
        {
            var account = new Account();

            // The license is expected to be inactive yet still carry the user's details and a
            // comma-separated feed list.
            var license = account.ReadLicense(User, Password, "1.0.0.0");
            Assert.False(license.IsActive);
            Assert.Equal("Dana", license.FirstName);
            Assert.Equal("JALRARENZip4Data,JALRARENCanadianData,JALRARENTigerData", license.AvailableFeeds);

            var usage = account.ReadUsage(User, Password, false);
            Assert.Equal("Standard", usage.DataplanName);
            Assert.Equal(10000L, usage.DataplanLimit);
            Assert.True(usage.IsSubscription);
        }

        [Fact]
        public void WrongCredentials_AreRefused()
        {
            // A wrong password surfaces as a WebException whose HttpWebResponse status is 401. An
            // unknown user also throws, with no status checked.
            var error = Assert.Throws<WebException>(() => new Account().ReadUsage(User, "wrong", false));
            Assert.Equal(HttpStatusCode.Unauthorized, ((HttpWebResponse)error.Response).StatusCode);
            Assert.Throws<WebException>(() => new ZipData().GetZip4("nobody@zenvanix.example", Password, new[] { "99999-9999" }));
        }

        [Fact]
        public void EnumExtensions_ParseListAndName()
        {
            Sample parsed;
            // The instance only supplies the enum type. "FIRST ONE" matches the Name attribute
            // text "first one" regardless of case.
            Assert.True(Sample.Second.TryParse("FIRST ONE", out parsed));
            Assert.Equal(Sample.First_One, parsed);
            Assert.False(Sample.Second.TryParse("third", out parsed));
            // After a failed parse the out value equals First_One, which is also default(Sample),
            // so this does not tell a reset apart from an untouched value.
            Assert.Equal(Sample.First_One, parsed);
            // An int out parameter is not an enum type, so TryParse is expected to throw
            // ArgumentException.
            Assert.Throws<ArgumentException>(() => Sample.Second.TryParse("x", out int notAnEnum));

            Assert.Equal(new[] { Sample.First_One, Sample.Second }, EnumExtensions.GetValues<Sample>());
            Assert.Equal("first one", Sample.First_One.GetName());
            // GetName returns the Name attribute text and null for a member without one.
            Assert.Null(Sample.Second.GetName());
        }
    }
}
