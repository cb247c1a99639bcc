/*
 * Checks PWHashAndSalt: the same password and salt give the same hash, a change in either (case
 * included) gives a different one, an empty salt gives null, and each new object without a given
 * salt hashes differently.
 */
using DravoVia.ProWatch.PWCommon;
using Xunit;

public class PWHashAndSaltTests
{
    [Fact]
    public void PasswordIsVerifiedAgainstItsSaltedHash()
    {
        var stored = new PWHashAndSalt();
        stored.ComputeHash("secret", "salt-1");

        var check = new PWHashAndSalt();

        Assert.Equal(128, stored.HashString.Length);
        Assert.Equal(stored.Hash, check.ComputeHash("secret", "salt-1"));
        Assert.NotEqual(stored.Hash, check.ComputeHash("secret", "salt-2"));
        Assert.NotEqual(stored.Hash, check.ComputeHash("Secret", "salt-1"));
        Assert.Null(check.ComputeHash("secret", ""));
    }

    [Fact]
    public void EachNewHashGetsItsOwnSalt()
    {
        Assert.NotEqual(new PWHashAndSalt().ComputeHash("secret"), new PWHashAndSalt().ComputeHash("secret"));
    }
}
