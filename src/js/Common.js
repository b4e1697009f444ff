// The application's own client functions, used by its pages.

// Shows the message in a jQuery UI dialog with the title.
function ShowError(title, message) {
    $('<div></div>').text(message).dialog({ title: title });
}

// Pages the results table #gvDetails ten rows a page, where it is there and not paged yet.
function setPageNation() {
    var table = $('#gvDetails');
    if (!table.length || DataTable.isDataTable(table[0])) return;
    table.prepend($('<thead></thead>').append(table.find('tr.TblSecHeader')));
    table.DataTable({ pageLength: 10, lengthChange: false, searching: false, ordering: false, info: false });
}

// Opens the url in a modal dialog.
function doModal(url) {
    $('<iframe></iframe>').attr('src', url).css({ width: '100%', border: 0 })
        .dialog({ modal: true, width: 600, height: 400 });
}
