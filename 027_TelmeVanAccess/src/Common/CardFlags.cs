namespace TelmeVan.Access.Common;

using System;

[Flags]
public enum CardFlags : short
{
    /// <summary>
    /// Each member is its own bit, so a card can carry several flags in one short.
    /// </summary>
    ActiveCard = 1,
    FreeAntipassback = 2,
    AntipassbackExempt = 4,
    Handicapped = 8,
    ExemptCard = 16,
    NoAntipassback = 32,
    DoNotUseCounts = 64,
    DoNotUseCurrentCounts = 128,

    // The name the card object gives the lowest bit.
    Bit0 = ActiveCard
}
