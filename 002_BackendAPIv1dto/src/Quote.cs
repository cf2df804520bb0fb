/*
 * Defines quote list items and quote lines, a QuoteList wrapping the items, and a line
 * add-or-update request carrying a scancode with detail and stock numbers.
 */
using System;
using System.Collections.Generic;

namespace Backend.API.v1.dto;

public class QuoteListItem
{
    public long quoteno { get; set; }
    public DateTime quotedate { get; set; }
    public string CustomerName { get; set; }

}

public class QuoteLine
{
    public long quotedetailno { get; set; }
    public string ItemName { get; set; }
    public long stockno { get; set; }
    public decimal quantity { get; set; }

}

/// <summary>
/// Declares no properties, so every instance is empty.
/// </summary>
public class QuoteListRequest
{
}

public class QuoteList
{
    public List<QuoteListItem> Quotes { get; set; } = new List<QuoteListItem>();

}
public class QuoteAddUpdateLineRequest
{
    public string scancode { get; set; }
    public long quotedetailno { get; set; }
    public long stockno { get; set; }
    public decimal quantity { get; set; }

}
