// Site script: what the master page calls (toggleSidebar) and the AI help button, which posts the
// user's question to its data-ai-help-url (~/Scripts/AiHelp.ashx) and shows the answer.
function toggleSidebar() {
    document.body.classList.toggle("sidebar-collapsed");
}

document.addEventListener("DOMContentLoaded", function () {
    var backdrop = document.getElementById("sidebarBackdrop");
    if (backdrop) {
        backdrop.addEventListener("click", toggleSidebar);
    }

    var button = document.querySelector("[data-ai-help-url]");
    if (!button) {
        return;
    }

    var panel = document.createElement("div");
    panel.className = "ai-help-panel";
    panel.hidden = true;
    button.parentNode.insertBefore(panel, button);

    button.addEventListener("click", function () {
        var question = window.prompt("Ask AI Help about this page:");
        if (question === null) {
            return;
        }

        panel.hidden = false;
        panel.textContent = "...";
        fetch(button.getAttribute("data-ai-help-url"), {
            method: "POST",
            credentials: "same-origin",
            headers: { "Content-Type": "application/json" },
            body: JSON.stringify({ pagePath: window.location.pathname, pageTitle: document.title, question: question })
        }).then(function (response) {
            return response.json();
        }).then(function (reply) {
            panel.textContent = reply.answer || "";
        }).catch(function () {
            panel.textContent = "AI Help is not available right now.";
        });
    });
});
