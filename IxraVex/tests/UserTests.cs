/*
 * Checks that User equality, hashing, sort order and ToString go by Username: ann with id 1 equals
 * ann with id 2, and bob sorts after ann.
 */
using System.Collections.Generic;
using IxraVex.Classes;
using Xunit;

namespace IxraVex.Tests
{
    public class UserTests
    {
        [Fact]
        public void UsersAreEqualHashedOrderedAndShownByUsername()
        {
            User ann = new User { Username = "ann", UserId = "1" };
            User bob = new User { Username = "bob" };
            Assert.True(ann.Equals(new User { Username = "ann", UserId = "2" }));
            Assert.False(ann.Equals(bob));
            Assert.Equal(ann.GetHashCode(), new User { Username = "ann" }.GetHashCode());
            List<User> users = new List<User> { bob, ann };
            users.Sort();
            Assert.Equal(new[] { ann, bob }, users);
            Assert.Equal("bob", bob.ToString());
        }
    }
}
