/*
 * Models a user whose equality, hash, sort order and text all come from Username alone;
 * ContactName and UserId are ignored.
 */
using System;

namespace IxraVex.Classes
{
    public class User : IComparable
    {
        public string ContactName { get; set; }
        public string Username { get; set; }
        public string UserId { get; set; }

        public User()
        {
        }

        public override bool Equals(object o)
        {
            return Username.Equals((o as User)?.Username);
        }
        public override string ToString()
        {
            return Username;
        }

        public override int GetHashCode()
        {
            return Username.GetHashCode();
        }

        public int CompareTo(object o)
        {
            // A null or non-User argument becomes null, which sorts before every string, so the
            // result is positive.
            return Username.CompareTo((o as User)?.Username);
        }
    }
}
