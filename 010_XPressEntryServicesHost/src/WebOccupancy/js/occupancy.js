// The occupancy page's script: the counts are read again every 30 seconds.
setTimeout(function () { window.location.reload(); }, 30000);
